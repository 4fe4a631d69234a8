' Plain stand-in for the SSO sign-in server. It signs a user in by name (no password), remembers
' the session in memory, and hands usr, sid and ts back to the agent encrypted in the URL.
' Pages: /login.aspx (GET form, POST sign-in; GET with user=NAME signs in at once, for scripts),
' /checkSession.aspx (POST session=JSON -> {"code":"OK"} or {"code":"FAILED"}), /oups.aspx.
' Usage: mono SsoServer.exe [port]   (default 8081, listens on 127.0.0.1)
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web
Imports Newtonsoft.Json
Imports SSOModel
Imports SSOModel.models

Module Program
    Private Const UrlKey As String = "URL_ENCRYPTION_KEY_PLACEHOLDER"
    ' sid -> user name of every session issued since start
    Private ReadOnly Sessions As New ConcurrentDictionary(Of String, String)

    Sub Main(ByVal args As String())
        Dim port As String = If(args.Length > 0, args(0), "8081")
        Dim listener As New HttpListener()
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        listener.Start()
        Console.WriteLine("SSO stand-in listening on http://127.0.0.1:{0}/", port)
        While True
            Dim ctx As HttpListenerContext = listener.GetContext()
            Threading.ThreadPool.QueueUserWorkItem(Sub() Handle(ctx))
        End While
    End Sub

    Private Sub Handle(ByVal ctx As HttpListenerContext)
        Dim req As HttpListenerRequest = ctx.Request
        Dim res As HttpListenerResponse = ctx.Response
        Try
            Dim raw As String = req.RawUrl
            Dim q As Integer = raw.IndexOf("?"c)
            Dim path As String = If(q >= 0, raw.Substring(0, q), raw).ToLowerInvariant()
            Dim query = HttpUtility.ParseQueryString(If(q >= 0, raw.Substring(q + 1), ""))
            Dim form = HttpUtility.ParseQueryString("")
            If req.HttpMethod = "POST" Then
                Using reader As New StreamReader(req.InputStream, Encoding.UTF8)
                    form = HttpUtility.ParseQueryString(reader.ReadToEnd())
                End Using
            End If
            Console.WriteLine("{0} {1} {2}", DateTime.Now.ToString("HH:mm:ss"), req.HttpMethod, raw)

            Select Case path
                Case "/login.aspx"
                    Dim user As String = If(form("user"), query("user"))
                    Dim urlfrom As String = If(form("urlfrom"), query("urlfrom"))
                    Dim urlto As String = If(form("urlto"), query("urlto"))
                    If String.IsNullOrWhiteSpace(user) Then
                        Send(res, 200, "text/html", LoginForm(urlfrom, urlto))
                    ElseIf String.IsNullOrEmpty(urlfrom) Then
                        IssueSession(user.Trim())
                        Send(res, 200, "text/html", Page("SSO", "Connecté : " & HttpUtility.HtmlEncode(user.Trim())))
                    Else
                        res.Redirect(RedirectUrl(user.Trim(), urlfrom, urlto))
                        res.Close()
                    End If
                Case "/checksession.aspx"
                    Dim ok As Boolean = False
                    Dim s As Session = JsonConvert.DeserializeObject(Of Session)(If(form("session"), ""))
                    If s IsNot Nothing AndAlso s.sessionUID IsNot Nothing AndAlso s.username IsNot Nothing Then
                        Dim owner As String = Nothing
                        ok = Sessions.TryGetValue(s.sessionUID, owner) AndAlso String.Equals(owner, s.username, StringComparison.OrdinalIgnoreCase)
                    End If
                    Send(res, 200, "application/json", JsonConvert.SerializeObject(New SSOResponse With {.code = If(ok, "OK", "FAILED")}))
                Case "/oups.aspx"
                    Send(res, 200, "text/html", Page("SSO - Oups", "Oups : la validation de la session a échoué. <a href=""/login.aspx"">Se connecter</a>"))
                Case Else
                    Send(res, 404, "text/html", Page("SSO", "Page introuvable."))
            End Select
        Catch ex As Exception
            Console.WriteLine("error: {0}", ex)
            Try
                Send(res, 500, "text/plain", ex.Message)
            Catch
            End Try
        End Try
    End Sub

    Private Function IssueSession(ByVal user As String) As String
        Dim sid As String = Guid.NewGuid().ToString("N")
        Sessions(sid) = user
        Return sid
    End Function

    ''' <summary>urlfrom?usr=..&amp;sid=..&amp;ts=..&amp;ReturnUrl=urlto. The agent reads each encrypted value
    ''' through Request.QueryString (one decoding) then Server.UrlDecode (a second one), so it is
    ''' URL-encoded twice here; ReturnUrl is read once and encoded once.</summary>
    Private Function RedirectUrl(ByVal user As String, ByVal urlfrom As String, ByVal urlto As String) As String
        Dim sid As String = IssueSession(user)
        Dim enc = Function(v As String) HttpUtility.UrlEncode(HttpUtility.UrlEncode(Cypher.AES_Encrypt(v, UrlKey)))
        Return String.Format("{0}{1}usr={2}&sid={3}&ts={4}&ReturnUrl={5}", urlfrom, If(urlfrom.Contains("?"), "&", "?"),
                             enc(user), enc(sid), enc(DateConvert.dateToString(DateTime.Now)), HttpUtility.UrlEncode(If(urlto, "")))
    End Function

    Private Function LoginForm(ByVal urlfrom As String, ByVal urlto As String) As String
        Return Page("SSO - Connexion",
            "<form method=""post"" action=""/login.aspx"">" &
            "<input type=""hidden"" name=""urlfrom"" value=""" & HttpUtility.HtmlAttributeEncode(If(urlfrom, "")) & """/>" &
            "<input type=""hidden"" name=""urlto"" value=""" & HttpUtility.HtmlAttributeEncode(If(urlto, "")) & """/>" &
            "<label>Nom d'utilisateur : <input type=""text"" name=""user"" autofocus/></label> " &
            "<input type=""submit"" value=""Se connecter""/></form>")
    End Function

    Private Function Page(ByVal title As String, ByVal body As String) As String
        Return "<!DOCTYPE html><html><head><meta charset=""utf-8""/><title>" & title & "</title></head><body><h1>" &
               title & "</h1>" & body & "</body></html>"
    End Function

    Private Sub Send(ByVal res As HttpListenerResponse, ByVal status As Integer, ByVal contentType As String, ByVal body As String)
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
        res.StatusCode = status
        res.ContentType = contentType & "; charset=utf-8"
        res.ContentLength64 = bytes.Length
        res.OutputStream.Write(bytes, 0, bytes.Length)
        res.Close()
    End Sub
End Module
