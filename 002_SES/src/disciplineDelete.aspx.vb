Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports SES.SES
Imports Newtonsoft.Json

''' <summary>
''' Confirmation dialog for deleting the WBS item given by the query string. On first load it shows
''' the item's code and name and warns when hours are recorded against it. The Yes button deletes
''' the item, then closes the dialog with a client-side script.
''' </summary>
Public Class disciplineDelete
    Inherits clsPageCYLAVEL

    Dim objDS As New DataSet
    Dim oWBS As objWBS

    Public Sub Charger()
        oWBS = sqlWBS.loadDataClass(CInt(lblID.Value), 0, 0)

        lblWBS.Text = oWBS.Code & " - " & oWBS.Nom

        ' The same label is later reused in Sauvegarder for the failure message.
        If sqlWBS.isWbsWithHour(CInt(lblEnID.Value), CInt(lblID.Value)) = True Then lblWarning.Visible = True

    End Sub

    Public Sub Sauvegarder()
        Try
            ' A failed CInt on an empty or non-numeric id is also caught here.
            sqlWBS.deleteData(CInt(lblID.Value), UserCYLAVEL.FullName)

        Catch ex As Exception
            lblWarning.Text = "Un problème est survenu lors de la suppression."
            lblWarning.Visible = True
            ' A disabled Yes button tells btnYes_Click not to close the form.
            btnYes.Enabled = False
        End Try
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Expires = -1

        ' The ids are copied from the query string on every request, postbacks included, so the
        ' click handlers read the same values.
        lblID.Value = Request.QueryString("id")
        lblEnID.Value = Request.QueryString("enid")

        If Not IsPostBack Then
            Call Charger()
        End If
    End Sub

    Protected Sub btnYes_Click(sender As Object, e As EventArgs) Handles btnYes.Click
        Call Sauvegarder()

        If btnYes.Enabled Then ScriptManager.RegisterClientScriptBlock(UpdatePanelMain, Me.GetType, "ButtonCloseClickScript", "<script type=""text/javascript"">closeFormTiny();</script>", False)
    End Sub

End Class
