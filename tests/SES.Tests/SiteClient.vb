Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

' Navigateur minimal des tests : témoins, redirections, connexion par le stand-in SSO et
' postbacks ASP.NET (les champs du formulaire sont relus dans la page rendue).
Public Class SiteClient
    ''' <summary>
    ''' GetPage and SignIn resolve relative paths against this base.
    ''' </summary>
    Public Const Site As String = "http://ses.company.example:8080/"
    ''' <summary>
    ''' The one container per client carries the session and SSO cookies from one request to the
    ''' next. Send attaches it to every request.
    ''' </summary>
    Public ReadOnly Cookies As New CookieContainer()
    ''' <summary>
    ''' LastUrl is the final URL after any redirects, and PostBack resolves the form action against
    ''' it.
    ''' </summary>
    Public LastUrl As Uri
    ''' <summary>
    ''' LastHtml is the last page received. PostBack, FieldName and FieldValue all read it.
    ''' </summary>
    Public LastHtml As String = ""

    Public Shared Function SignIn(userName As String, Optional page As String = "default.aspx") As SiteClient
        Dim client As New SiteClient()
        client.GetPage(Site & page)
        ' La page demandée mène à l'agent, puis à la page de connexion du stand-in SSO.
        Assert.Contains("/login.aspx", client.LastUrl.AbsolutePath)
        ' The "&" only works if the login URL already carries a query string. After the user name
        ' is added, the login answer redirects back to the page asked for.
        client.GetPage(client.LastUrl.ToString() & "&user=" & userName)
        Return client
    End Function

    Public Function GetPage(url As String) As String
        ' Relative URLs are resolved against Site, while absolute ones pass through unchanged. A
        ' null body makes Send issue a GET.
        Return Send(CType(WebRequest.Create(New Uri(New Uri(Site), url)), HttpWebRequest), Nothing)
    End Function

    ' Reposte le dernier formulaire rendu (champs cachés, textes, cases cochées, listes) avec les
    ' changements "id=valeur" ; id est la fin du nom du champ (ex. "btnSave", "grid$sel"), et un id
    ' répété coche plusieurs cases.
    Public Function PostBack(ParamArray changes() As String) As String
        ' A list is used instead of a dictionary, so that several checked boxes can share one
        ' name.
        Dim fields As New List(Of KeyValuePair(Of String, String))
        For Each m As Match In Regex.Matches(LastHtml, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim tag = m.Value
            Dim name = Attr(tag, "name"), type = If(Attr(tag, "type"), "text").ToLower()
            ' Buttons are left out. Only the button named in the changes gets posted, as a browser
            ' posts only the button that was clicked.
            If name Is Nothing OrElse type = "submit" OrElse type = "button" OrElse type = "image" Then Continue For
            ' Unchecked boxes are not sent at all, and a checked box with no value attribute sends
            ' "on".
            If (type = "checkbox" OrElse type = "radio") AndAlso Not Regex.IsMatch(tag, "\schecked\b", RegexOptions.IgnoreCase) Then Continue For
            fields.Add(New KeyValuePair(Of String, String)(name, WebUtility.HtmlDecode(If(Attr(tag, "value"), "on"))))
        Next
        For Each m As Match In Regex.Matches(LastHtml, "<select\b[^>]*>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ' The selected option is used if there is one, otherwise the first option. A select
            ' with no options sends nothing.
            Dim opt = Regex.Match(m.Groups(1).Value, "<option\b[^>]*selected[^>]*>", RegexOptions.IgnoreCase)
            If Not opt.Success Then opt = Regex.Match(m.Groups(1).Value, "<option\b[^>]*>", RegexOptions.IgnoreCase)
            If opt.Success Then fields.Add(New KeyValuePair(Of String, String)(Attr(m.Value, "name"), WebUtility.HtmlDecode(Attr(opt.Value, "value"))))
        Next
        For Each m As Match In Regex.Matches(LastHtml, "<textarea\b[^>]*>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ' Leading CR and LF are trimmed because the newline after an opening textarea tag is
            ' not part of its value.
            fields.Add(New KeyValuePair(Of String, String)(Attr(m.Value, "name"), WebUtility.HtmlDecode(m.Groups(1).Value).TrimStart(ChrW(13), ChrW(10))))
        Next
        ' Each change is split at its first "=", so a value may itself contain "=". FieldName
        ' expands the short id, and it fails the test if no such field exists.
        Dim pairs = changes.Select(Function(c) New KeyValuePair(Of String, String)(FieldName(c.Substring(0, c.IndexOf("="c))), c.Substring(c.IndexOf("="c) + 1))).ToList()
        ' Every rendered entry with a changed name is removed before the changes are added. So
        ' repeated ids replace a whole group, such as grid selections, instead of adding to it.
        fields.RemoveAll(Function(f) pairs.Any(Function(p) p.Key = f.Key))
        fields.AddRange(pairs)
        Dim body = String.Join("&", fields.Select(Function(f) Uri.EscapeDataString(f.Key) & "=" & Uri.EscapeDataString(f.Value)))
        ' The action is resolved against LastUrl because it may be relative. It is HTML-decoded
        ' because "&" can be rendered as "&amp;".
        Dim action = Attr(Regex.Match(LastHtml, "<form\b[^>]*>", RegexOptions.IgnoreCase).Value, "action")
        Dim request = CType(WebRequest.Create(New Uri(LastUrl, WebUtility.HtmlDecode(action))), HttpWebRequest)
        request.Method = "POST"
        request.ContentType = "application/x-www-form-urlencoded"
        Return Send(request, Encoding.UTF8.GetBytes(body))
    End Function

    ' Le nom complet, dans la dernière page, du champ dont le nom finit par id.
    Public Function FieldName(id As String) As String
        ' Names starting with "__", such as __EVENTTARGET, are returned unchanged.
        If id.StartsWith("__") Then Return id
        ' This matches the first name that equals id or ends in "$" followed by id. For example,
        ' "btnSave" matches "ctl00$Main$btnSave", and that full name is returned.
        Dim m = Regex.Match(LastHtml, "name=""([^""]*\$)?" & Regex.Escape(id) & """")
        Assert.True(m.Success, "Champ absent : " & id)
        Return m.Groups(1).Value & id
    End Function

    ' La valeur rendue du champ dont le nom finit par id.
    Public Function FieldValue(id As String) As String
        ' Only input tags are searched, so this cannot read a select or a textarea.
        Dim tag = Regex.Match(LastHtml, "<input\b[^>]*name=""" & Regex.Escape(FieldName(id)) & """[^>]*>").Value
        Return WebUtility.HtmlDecode(Attr(tag, "value"))
    End Function

    Private Function Send(request As HttpWebRequest, body As Byte()) As String
        request.CookieContainer = Cookies
        ' Redirects are followed, so LastUrl and LastHtml always describe the final page.
        request.AllowAutoRedirect = True
        ' The timeout is 120000 ms, which is two minutes.
        request.Timeout = 120000
        If body IsNot Nothing Then
            Using s = request.GetRequestStream()
                s.Write(body, 0, body.Length)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = CType(ex.Response, HttpWebResponse)
        End Try
        Using response
            LastUrl = response.ResponseUri
            Using reader As New StreamReader(response.GetResponseStream(), Encoding.UTF8)
                LastHtml = reader.ReadToEnd()
            End Using
        End Using
        Return LastHtml
    End Function

    Private Shared Function Attr(tag As String, name As String) As String
        ' The attribute value may be in double or single quotes, and an unquoted value gives
        ' Nothing. The "\s" before the name keeps "name" from matching inside an attribute like
        ' "data-name".
        Dim m = Regex.Match(tag, "\s" & name & "\s*=\s*(""([^""]*)""|'([^']*)')", RegexOptions.IgnoreCase)
        If Not m.Success Then Return Nothing
        Return If(m.Groups(2).Success, m.Groups(2).Value, m.Groups(3).Value)
    End Function
End Class
