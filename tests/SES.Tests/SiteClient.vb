Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

' Navigateur minimal des tests : témoins, redirections, connexion par le stand-in SSO et
' postbacks ASP.NET (les champs du formulaire sont relus dans la page rendue).
Public Class SiteClient
    Public Const Site As String = "http://ses.company.example:8080/"
    Public ReadOnly Cookies As New CookieContainer()
    Public LastUrl As Uri
    Public LastHtml As String = ""

    Public Shared Function SignIn(userName As String, Optional page As String = "default.aspx") As SiteClient
        Dim client As New SiteClient()
        client.GetPage(Site & page)
        ' La page demandée mène à l'agent, puis à la page de connexion du stand-in SSO.
        Assert.Contains("/login.aspx", client.LastUrl.AbsolutePath)
        client.GetPage(client.LastUrl.ToString() & "&user=" & userName)
        Return client
    End Function

    Public Function GetPage(url As String) As String
        Return Send(CType(WebRequest.Create(New Uri(New Uri(Site), url)), HttpWebRequest), Nothing)
    End Function

    ' Reposte le dernier formulaire rendu : champs cachés, textes, cases cochées et listes,
    ' modifiés par changes (une valeur Nothing retire le champ).
    Public Function PostBack(changes As IDictionary(Of String, String)) As String
        Dim fields As New NameValueCollection()
        For Each m As Match In Regex.Matches(LastHtml, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim tag = m.Value
            Dim name = Attr(tag, "name"), type = If(Attr(tag, "type"), "text").ToLower()
            If name Is Nothing OrElse type = "submit" OrElse type = "button" OrElse type = "image" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not Regex.IsMatch(tag, "\schecked\b", RegexOptions.IgnoreCase) Then Continue For
            fields(name) = WebUtility.HtmlDecode(If(Attr(tag, "value"), If(type = "checkbox", "on", "")))
        Next
        For Each m As Match In Regex.Matches(LastHtml, "<select\b[^>]*>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim opt = Regex.Match(m.Groups(1).Value, "<option\b[^>]*selected[^>]*>", RegexOptions.IgnoreCase)
            If Not opt.Success Then opt = Regex.Match(m.Groups(1).Value, "<option\b[^>]*>", RegexOptions.IgnoreCase)
            If opt.Success Then fields(Attr(m.Value, "name")) = WebUtility.HtmlDecode(Attr(opt.Value, "value"))
        Next
        For Each m As Match In Regex.Matches(LastHtml, "<textarea\b[^>]*>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            fields(Attr(m.Value, "name")) = WebUtility.HtmlDecode(m.Groups(1).Value)
        Next
        For Each kv In changes
            If kv.Value Is Nothing Then fields.Remove(kv.Key) Else fields(kv.Key) = kv.Value
        Next
        Dim action = Attr(Regex.Match(LastHtml, "<form\b[^>]*>", RegexOptions.IgnoreCase).Value, "action")
        Dim body As New StringBuilder()
        For Each key As String In fields.AllKeys
            body.Append(If(body.Length > 0, "&", "")).Append(Uri.EscapeDataString(key)).Append("=").Append(Uri.EscapeDataString(fields(key)))
        Next
        Dim request = CType(WebRequest.Create(New Uri(LastUrl, WebUtility.HtmlDecode(action))), HttpWebRequest)
        request.Method = "POST"
        request.ContentType = "application/x-www-form-urlencoded"
        Return Send(request, Encoding.UTF8.GetBytes(body.ToString()))
    End Function

    ' Le nom d'un contrôle rendu dont l'identifiant se termine par id (ex. "btnSave").
    Public Function NameOf_(id As String) As String
        Dim m = Regex.Match(LastHtml, "name=""([^""]*\$" & id & "|" & id & ")""")
        Assert.True(m.Success, "Champ absent : " & id)
        Return m.Groups(1).Value
    End Function

    Private Function Send(request As HttpWebRequest, body As Byte()) As String
        request.CookieContainer = Cookies
        request.AllowAutoRedirect = True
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
        Dim m = Regex.Match(tag, "\s" & name & "\s*=\s*(""([^""]*)""|'([^']*)')", RegexOptions.IgnoreCase)
        If Not m.Success Then Return Nothing
        Return If(m.Groups(2).Success, m.Groups(2).Value, m.Groups(3).Value)
    End Function
End Class
