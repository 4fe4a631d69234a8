' Acts as a single sign-on agent page. On the first GET it either logs the user off or builds a
' local login from SSO credentials. Those credentials come from encrypted usr, sid and ts query
' values, or from the SSOAgent.Authentication cookie that this page writes after such a visit;
' cookie credentials older than twelve hours are dropped. The pair is checked by posting it to the
' SSO server's checkSession.aspx. An OK answer stores USERNAME in session, issues a forms ticket
' and redirects to a return URL limited to this host; other outcomes redirect to the SSO login or
' error page.
Imports System.Web
Imports System.Web.Security

Imports System.Web.HttpContext
Imports System.Net
Imports System.Collections.Specialized
Imports System.Text
Imports SSOModel
Imports SSOModel.models
Imports Newtonsoft.Json

Public Class agent
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Try
                ' This branch is reached whenever logoff is non-empty, but only TRUE, in any
                ' letter case, acts. A value such as logoff=no leaves the page doing nothing,
                ' because the login path sits in the outer Else.
                If GetParamValue("logoff").Length > 0 Then
                    If GetParamValue("logoff").ToUpper().Equals("TRUE") Then
                        logoff()

                        Exit Sub
                    End If
                Else
                    ' Defaults to the forms DefaultUrl. A relative value is prefixed with
                    ' GetFullURL: in an application at /ses on port 8080, /x.aspx gains the
                    ' scheme, the host, :8080 and /ses before it. A value Uri cannot parse throws
                    ' into the Catch below.
                    Dim returnUrl As String = If(GetParamValue("ReturnUrl").Length > 0, GetParamValue("ReturnUrl"), "/" & FormsAuthentication.DefaultUrl)
                    If Not Uri.IsWellFormedUriString(returnUrl, UriKind.Absolute) Then
                        returnUrl = String.Format("{0}{1}", GetFullURL, returnUrl)
                    End If
                    Dim redirectUrl As New Uri(returnUrl)
                    ' An absolute URL with another host, or a scheme other than http or https, is
                    ' replaced by this application's default page.
                    If Not IsApplicationUrl(redirectUrl) Then
                        returnUrl = String.Format("{0}{1}", GetFullURL, "/" & FormsAuthentication.DefaultUrl)
                        redirectUrl = New Uri(returnUrl)
                    End If
                    ' A bare root path has DefaultUrl appended, with every slash removed from it.
                    If redirectUrl.LocalPath.Equals("/") Then
                        returnUrl &= FormsAuthentication.DefaultUrl.Replace("/", "")
                    End If

                    Dim username As String = GetParamValue("usr")
                    Dim sessionUID As String = GetParamValue("sid")
                    Dim isValid As String = ""
                    Dim timestamp As String = GetParamValue("ts")

                    ' USERNAME is cleared first, so every path except the OK branch leaves the
                    ' session without a user.
                    Session.Add("USERNAME", Nothing)

                    Dim generateCookieSession As Boolean = False
                    ' Query credentials need only usr and sid to enter this branch. ts is
                    ' decrypted whether or not it was sent, and the three-field test below still
                    ' needs a non-empty result. This path skips the twelve-hour age check and
                    ' marks that the agent cookie must be written.
                    If username.Length > 0 AndAlso sessionUID.Length > 0 Then
                        username = Cypher.AES_Decrypt(Server.UrlDecode(username), "URL_ENCRYPTION_KEY_PLACEHOLDER")
                        sessionUID = Cypher.AES_Decrypt(Server.UrlDecode(sessionUID), "URL_ENCRYPTION_KEY_PLACEHOLDER")
                        timestamp = Cypher.AES_Decrypt(Server.UrlDecode(timestamp), "URL_ENCRYPTION_KEY_PLACEHOLDER")
                        generateCookieSession = True
                    Else
                        ' Cookie fields are copied only when present. They are decrypted only when
                        ' all three exist, using the one-argument AES_Decrypt overload rather than
                        ' the query-string key.
                        Dim cookie As HttpCookie = Request.Cookies("SSOAgent.Authentication")
                        If cookie IsNot Nothing Then
                            If cookie("sessionuid") IsNot Nothing Then sessionUID = cookie("sessionuid")
                            If cookie("username") IsNot Nothing Then username = cookie("username")
                            If cookie("timestamp") IsNot Nothing Then timestamp = cookie("timestamp")
                        End If

                        If username.Length > 0 AndAlso sessionUID.Length > 0 AndAlso timestamp.Length > 0 Then
                            username = Cypher.AES_Decrypt(username)
                            sessionUID = Cypher.AES_Decrypt(sessionUID)
                            timestamp = Cypher.AES_Decrypt(timestamp)

                            Dim tempTimestamp As DateTime = DateConvert.stringToDate(timestamp)
                            ' Compare is greater than zero only strictly after the timestamp plus
                            ' twelve hours. A timestamp of 08:00 is cleared at 20:01, which fails
                            ' the test below and leads to the login redirect.
                            If DateTime.Compare(DateTime.Now, tempTimestamp.AddHours(12)) > 0 Then
                                timestamp = String.Empty
                            End If
                        End If
                    End If

                    If username.Length > 0 AndAlso sessionUID.Length > 0 AndAlso timestamp.Length > 0 Then
                        ' ValidateSession returns the SSO reply code. OK, FAILED and every other
                        ' code, including ERROR for an unreadable reply, each take their own
                        ' branch.
                        isValid = ValidateSession(username, sessionUID)
                        If isValid = "OK" Then
                            Session.Add("USERNAME", username)

                            ' A ticket is issued only when the request carries no forms cookie. It
                            ' starts at the SSO timestamp, so it lapses twelve hours after that
                            ' moment, not twelve hours after now.
                            If Request.Cookies.Get(FormsAuthentication.FormsCookieName) Is Nothing Then
                                Dim issueDate As DateTime = DateConvert.stringToDate(timestamp)
                                Dim authenticationCookie As HttpCookie = GenerateAuthenticationCookie(username, sessionUID, issueDate)
                                Response.Cookies.Add(authenticationCookie)
                            End If
                            ' Only a query-string login writes the agent cookie. Its fields are
                            ' re-encrypted with the authentication key so that a later visit
                            ' without query values can rebuild the login.
                            If generateCookieSession Then
                                Dim cookie As HttpCookie = GenerateSessionCookie(Cypher.AES_Encrypt(username, "AUTH_ENCRYPTION_KEY_PLACEHOLDER"),
                                                            Cypher.AES_Encrypt(sessionUID, "AUTH_ENCRYPTION_KEY_PLACEHOLDER"),
                                                            Cypher.AES_Encrypt(timestamp, "AUTH_ENCRYPTION_KEY_PLACEHOLDER"))
                                Response.Cookies.Add(cookie)
                            End If

                            If Not HttpContext.Current.Request.Path.EndsWith(returnUrl, StringComparison.InvariantCultureIgnoreCase) Then
                                ' Every redirect in this method passes False, so the response is
                                ' not ended by a thread abort. No further statements follow the
                                ' branch, so the page just completes.
                                Response.Redirect(returnUrl, False)
                            End If
                        ElseIf isValid = "FAILED" Then
                            ' urlfrom points back to this agent page and urlto carries the return
                            ' URL, both URL-encoded. This lets the SSO login send the user back
                            ' here with fresh credentials.
                            Dim currentUrl As String = GetFullURL & "/agent.aspx"
                            Dim urlLoginReturn As String = GetSSOLoginURL(String.Format("urlfrom={0}&urlto={1}", Server.UrlEncode(currentUrl), Server.UrlEncode(returnUrl)))
                            Debug.Print(String.Format("Redirect to {0}", urlLoginReturn))
                            Response.Redirect(urlLoginReturn, False)
                        Else
                            Debug.Print(String.Format("Redirect to {0}", SsoUrl & "/oups.aspx"))
                            ' Any code other than OK or FAILED, such as ERROR, goes to the SSO
                            ' error page.
                            Response.Redirect(SsoUrl & "/oups.aspx", False)
                        End If

                    Else
                        ' With incomplete or expired credentials, the same login redirect as the
                        ' FAILED case is built.
                        Dim currentUrl As String = GetFullURL & "/agent.aspx"
                        Dim urlLoginParams As String = String.Format("urlfrom={0}&urlto={1}", Server.UrlEncode(currentUrl), Server.UrlEncode(returnUrl))
                        Debug.Print(String.Format("Redirect to {0}", urlLoginParams))
                        Response.Redirect(GetSSOLoginURL(urlLoginParams), False)
                    End If
                End If

            Catch ex As Exception
                ' Any exception, such as a failed SSO call or an unparsable URL, ends with its
                ' message written into the page and no redirect.
                Response.Write(String.Format("Oups : {0}", ex.Message))
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Posts the username and session UID as JSON in a form field named session, then returns the
    ''' code from the JSON reply. WebClient network or HTTP errors and malformed JSON propagate to
    ''' the caller. A reply that deserializes to Nothing yields ERROR.
    ''' </summary>
    Private Function ValidateSession(ByVal username As String, ByVal sessionID As String) As String
        Dim ssoSession As New SSOModel.models.Session With {.username = username, .sessionUID = sessionID}
        Dim data As New NameValueCollection
        data.Add("session", JsonConvert.SerializeObject(ssoSession))
        Using client As New WebClient

            Dim responseBytes As Byte() = client.UploadValues(SsoUrl & "/checkSession.aspx", "POST", data)
            Dim result As String = New UTF8Encoding().GetString(responseBytes)
            Dim validationResponse As SSOModel.models.SSOResponse = JsonConvert.DeserializeObject(Of SSOModel.models.SSOResponse)(result)
            If validationResponse Is Nothing Then Return "ERROR"
            Return validationResponse.code
        End Using
    End Function

    ''' <summary>
    ''' Builds a version 1 forms ticket marked persistent, expiring twelve hours after issueDate,
    ''' with the SSO session UID in its user data as [suid:value]. FormsAuthentication.Encrypt
    ''' protects the ticket with the site's machine key. The cookie is HttpOnly and scoped to the
    ''' parent domain through the leading dot; it has no Expires, so the browser keeps it only for
    ''' its own session.
    ''' </summary>
    Private Function GenerateAuthenticationCookie(ByVal username As String, ByVal suid As String, ByVal issueDate As DateTime) As HttpCookie
        Dim ticket As New FormsAuthenticationTicket(1,
                                                    username,
                                                    issueDate,
                                                    issueDate.AddHours(12),
                                                    True,
                                                    String.Format("[suid:{0}]", suid),
                                                    FormsAuthentication.FormsCookiePath)
        Dim cookieValue As String = FormsAuthentication.Encrypt(ticket)
        Dim _cookie As New HttpCookie(FormsAuthentication.FormsCookieName, cookieValue) With {.HttpOnly = True, .Domain = ".company.example"}
        Return _cookie
    End Function

    ''' <summary>
    ''' Both cookies are overwritten with an expiry one year in the past so the browser discards
    ''' them. The SSO cookie is given the same Domain it was written with, because the browser
    ''' matches on it before removing the cookie.
    ''' </summary>
    Private Sub logoff()
        FormsAuthentication.SignOut()
        Session.Abandon()
        ' Clear authentication cookie
        Dim cookie1 As New HttpCookie(FormsAuthentication.FormsCookieName, "")
        cookie1.Expires = DateTime.Now.AddYears(-1)
        Response.Cookies.Add(cookie1)
        'clear SSO cookie 
        Dim cookie2 As New HttpCookie("SSOAgent.Authentication", "")
        cookie2.Expires = DateTime.Now.AddYears(-1)
        cookie2.Domain = "company.example"
        Response.Cookies.Add(cookie2)

        ' Redirect user back to the login page.
        Response.Redirect(SsoUrl & "/login.aspx", False)
    End Sub

    ''' <summary>
    ''' A multi-value cookie holding the three encrypted fields. Expires at DateTime.MaxValue keeps
    ''' it across browser restarts, so its age is limited only by Page_Load's twelve-hour check on
    ''' its timestamp.
    ''' </summary>
    Private Function GenerateSessionCookie(ByVal username As String, ByVal sessionUID As String, ByVal timestamp As String) As HttpCookie
        Dim cookie As HttpCookie = New HttpCookie("SSOAgent.Authentication")
        cookie("username") = username
        cookie("sessionuid") = sessionUID
        cookie("timestamp") = timestamp
        cookie.Expires = DateTime.MaxValue
        cookie.Domain = "company.example"
        Return cookie
    End Function

    ''' <summary>
    ''' The host comparison ignores letter case, and port and path are not compared.
    ''' </summary>
    Private Function IsApplicationUrl(ByVal url As Uri) As Boolean
        If Not (url.Scheme = Uri.UriSchemeHttp OrElse url.Scheme = Uri.UriSchemeHttps) Then Return False
        Return String.Equals(url.Host, Request.Url.Host, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Reads the query string only. A missing or empty value returns an empty string, so callers
    ''' can test Length without checking for Nothing.
    ''' </summary>
    Private Function GetParamValue(ByVal paramName As String) As String
        If Request.QueryString.Get(paramName) IsNot Nothing AndAlso Request.QueryString(paramName).Length > 0 Then
            Return Request.QueryString(paramName)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' params must already be URL-encoded. "?" and params are appended only when params is
    ''' non-empty.
    ''' </summary>
    Public Shared Function GetSSOLoginURL(Optional params As String = Nothing) As String
        Dim url As String = SsoUrl & "/login.aspx"
        If params IsNot Nothing AndAlso params.Length > 0 Then
            url &= String.Format("?{0}", params)
        End If
        Return url
    End Function

    ' Address of the SSO server, from the web.config appSetting "SsoUrl" (no trailing slash).
    Private Shared ReadOnly Property SsoUrl() As String
        Get
            ' A missing SsoUrl setting makes this line throw, since TrimEnd is called on Nothing.
            Return ConfigurationManager.AppSettings("SsoUrl").TrimEnd("/"c)
        End Get
    End Property

    ''' <summary>
    ''' Combines the current request's scheme, host, port and application path, with no trailing
    ''' slash. Port 80 or 443 is omitted for either scheme. A root application yields just scheme
    ''' and host, while /ses on port 8443 ends in :8443/ses. Without an HTTP context the result is
    ''' an empty string.
    ''' </summary>
    Private ReadOnly Property GetFullURL() As String
        Get
            Dim serverName As String = String.Empty
            Dim context As HttpContext = HttpContext.Current
            If context IsNot Nothing Then
                serverName = String.Format("{0}://{1}{2}{3}", context.Request.Url.Scheme, context.Request.Url.Host, If((context.Request.Url.Port = 80 Or context.Request.Url.Port = 443), String.Empty, String.Format(":{0}", context.Request.Url.Port)), context.Request.ApplicationPath)
            End If
            If serverName.EndsWith("/") Then serverName = serverName.Remove(serverName.Length - 1)
            Return serverName
        End Get
    End Property

End Class
