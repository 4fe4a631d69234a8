' Diagnostic page that writes the contents of two cookies into lblStats. If the
' SSOAgent.Authentication cookie is present, its sessionuid, username and timestamp subkeys are
' decrypted through SSOModel.models.Cypher.AES_Decrypt and shown with the cookie's domain and
' expiry. If the forms-authentication cookie is present, its ticket is decrypted with
' FormsAuthentication.Decrypt and its name, dates, user data and domain are appended. Each section
' is skipped when its cookie is absent.
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.Security
Public Class stats
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strInfo As String = ""
        Dim cookie As HttpCookie
        Dim cookieForm As HttpCookie

        cookieForm = Request.Cookies("SSOAgent.Authentication")
        Dim formUID As String
        Dim formUsername As String
        Dim formTimestamp As String
        Dim formDomain As String
        Dim formExpiry As DateTime
        Dim formExpiryS As String

        If cookieForm IsNot Nothing Then
            formUID = cookieForm.Item("sessionuid")
            formUsername = cookieForm.Item("username")
            formTimestamp = cookieForm.Item("timestamp")
            ' Browsers don't send domain or expiry with a request cookie, so these usually read as
            ' empty and DateTime.MinValue.
            formDomain = cookieForm.Domain
            formExpiry = cookieForm.Expires
            formExpiryS = formExpiry.ToString

            ' The subkeys arrive encrypted and are decrypted in place before display.
            formUsername = SSOModel.models.Cypher.AES_Decrypt(formUsername, "")
            formUID = SSOModel.models.Cypher.AES_Decrypt(formUID, "")
            formTimestamp = SSOModel.models.Cypher.AES_Decrypt(formTimestamp, "")

            ' Each cookie value is HTML-encoded because the label renders its text as markup.
            strInfo = String.Format("<b>Session Cookie: {0}</b><br/>SessionUID: {1}<br/>Username: {2}<br/>Timestamp: {3}<br/>Domain: {4}<br/>Expiration: {5}<br/><br/>",
                                    "SSOAgent.Authentication", HttpUtility.HtmlEncode(formUID), HttpUtility.HtmlEncode(formUsername), HttpUtility.HtmlEncode(formTimestamp), HttpUtility.HtmlEncode(formDomain), HttpUtility.HtmlEncode(formExpiryS))

        End If


        cookie = Request.Cookies(FormsAuthentication.FormsCookieName)

        If cookie IsNot Nothing Then
            Dim cookieFormsAuth As HttpCookie = Request.Cookies(FormsAuthentication.FormsCookieName)
            ' The cookie value is the encrypted ticket, and decrypting it yields the fields read
            ' below.
            Dim FormsAuthTicket As FormsAuthenticationTicket = FormsAuthentication.Decrypt(cookieFormsAuth.Value)
            Dim cookiePath As String
            Dim expiration As DateTime
            Dim expired As Boolean
            Dim isPersistent As Boolean
            Dim issueDate As DateTime
            Dim name As String
            Dim userData As String
            Dim version As String
            Dim domain As String

            With FormsAuthTicket
                cookiePath = FormsAuthTicket.CookiePath
                expiration = FormsAuthTicket.Expiration
                expired = FormsAuthTicket.Expired
                isPersistent = FormsAuthTicket.IsPersistent
                issueDate = FormsAuthTicket.IssueDate
                name = FormsAuthTicket.Name
                userData = FormsAuthTicket.UserData
                version = FormsAuthTicket.Version.ToString
                domain = cookieFormsAuth.Domain
            End With

            ' The forms section is appended after any SSO section; the two dates are formatted
            ' with the current culture.
            strInfo = strInfo & String.Format("<b>Auth Cookie: {0}</b><br/>Name: {1}<br/>Issue Date: {2}<br/>Expiration Date: {3}<br/>User Data:{4}<br/>Domain: {5}<br/>",
                                     HttpUtility.HtmlEncode(FormsAuthentication.FormsCookieName), HttpUtility.HtmlEncode(name), issueDate, expiration, HttpUtility.HtmlEncode(userData), HttpUtility.HtmlEncode(domain))
        End If
        ' The label stays empty when neither cookie is present.
        lblStats.Text = strInfo
    End Sub
End Class
