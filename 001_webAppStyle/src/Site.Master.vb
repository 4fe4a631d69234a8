''' <summary>
''' Master page whose Load handler tests for a non-postback request but takes no action.
''' </summary>
Public Class Site
    Inherits System.Web.UI.MasterPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
        End If
    End Sub

End Class
