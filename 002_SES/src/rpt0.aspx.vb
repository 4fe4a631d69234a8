' Report page that marks the parameter report as the selected Rapport item in the shared session
' object, so the master page expands that group and highlights the item, and shows the record's ID
' and title.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Services

Public Class rpt0
    Inherits System.Web.UI.Page

    Private c_SessionSES As clsSessionSES

    Sub sessionInfo()
        c_SessionSES = Session("SESINFO")
        c_SessionSES.selectedMenu = clsSessionSES.menuSES.Rapport
        ' This item index is what the master page selects inside the Rapport group.
        c_SessionSES.selectedMenuRapport = clsSessionSES.menuRapportSES.Parametre
        Me.lblSES_Info.Text = String.Format("{0} - {1}", c_SessionSES.sesID, Server.HtmlEncode(c_SessionSES.sesTitre))
        ' Stored back so the master's setMenu, run after this Load, reads the choice.
        Session("SESINFO") = c_SessionSES

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.sessionInfo()
    End Sub



End Class
