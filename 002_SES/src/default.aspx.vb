''' <summary>
''' Any behaviour beyond this Page_Load comes from the base class clsPageCYLAVEL.
''' </summary>
Public Class _default
    Inherits clsPageCYLAVEL

    Private c_SessionSES As clsSessionSES

    Public Sub sessionInfo()
        c_SessionSES = Session("SESINFO")
        c_SessionSES.selectedMenu = clsSessionSES.menuSES.Accueil
        Me.lblSES_Info.Text = String.Format("{0} - {1}", c_SessionSES.sesID, Server.HtmlEncode(c_SessionSES.sesTitre))
        Session("SESINFO") = c_SessionSES
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        sessionInfo()

    End Sub

End Class
