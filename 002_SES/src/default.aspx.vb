''' <summary>
''' Any behaviour beyond this Page_Load comes from the base class clsPageCYLAVEL.
''' </summary>
Public Class _default
    Inherits clsPageCYLAVEL

    Private c_SessionSES As SES.clsSessionSES

    Public Sub sessionInfo()

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        sessionInfo()

    End Sub

End Class
