' Search page that marks Recherche as the selected menu in the shared session object and shows
' that object's ID and encoded title; Session("SESINFO") must already be set.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Services

Public Class recherche
    Inherits clsPageCYLAVEL

    Private c_SessionSES As clsSessionSES

    Sub sessionInfo()
        c_SessionSES = Session("SESINFO")
        ' Throws NullReferenceException if no session object exists.
        c_SessionSES.selectedMenu = clsSessionSES.menuSES.Recherche
        Me.lblSES_Info.Text = String.Format("{0} - {1}", c_SessionSES.sesID, Server.HtmlEncode(c_SessionSES.sesTitre))
        ' Stores the object back so later reads see the new selection.
        Session("SESINFO") = c_SessionSES

    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.sessionInfo()
    End Sub


End Class
