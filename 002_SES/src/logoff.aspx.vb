' Logs the user out by ending forms authentication and the session, then replacing the forms
' cookie with an empty one dated a year back so the browser drops it.
Imports System.Web.Security
Public Class logoff
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        FormsAuthentication.SignOut()
        Session.Abandon()
        Dim c As HttpCookie = New HttpCookie(FormsAuthentication.FormsCookieName, "")
        If (c IsNot Nothing) Then
            c.Expires = DateTime.Now.AddYears(-1)
            c.Domain = ".societe.example"
            Response.Cookies.Add(c)
            Response.Write("FUCK")
        End If

    End Sub
End Class
