' Confirms and deletes one WBS. Its ID and entity ID are copied from the query string into hidden
' fields on every request. The first load shows the WBS and disables the Yes button when the WBS
' has children or recorded hours. On Yes, both checks run again before the delete. The client-side
' close script runs only if the button is still enabled, so a blocked or failed delete leaves the
' dialog open with its warning.
Imports System.Data
Imports System.Web
Imports System.Web.UI
Public Class wbsDelete
    Inherits clsPageCYLAVEL
    Dim objDS As New DataSet
    Dim oWBS As SES.objWBS

    Public Sub Charger()
        oWBS = SES.sqlWBS.loadDataClass(CInt(lblID.Value), 0, 0)
        lblWBS.Text = oWBS.Code & " - " & oWBS.Nom
        lblWarning.Text = ""

        If SES.sqlWBS.isWbsWithChild(CInt(lblID.Value)) Then
            lblWarning.Text = "Avertissement - Vous devez supprimer les WBS associés au « " & oWBS.Code & " » avant de supprimer celui-ci. "
        End If

        ' The hours check runs second, so when both conditions hold, its message replaces the
        ' child warning.
        If SES.sqlWBS.isWbsWithHour(CInt(lblEnID.Value), CInt(lblID.Value)) = True Then
            lblWarning.Text = "Avertissement - Il y a des heures associées à ce WBS"
        End If

        If lblWarning.Text.Trim <> "" Then
            btnYes.Enabled = False
        End If
    End Sub

    Public Sub Sauvegarder()
        Try
            If SES.sqlWBS.isWbsWithChild(CInt(lblID.Value)) OrElse SES.sqlWBS.isWbsWithHour(CInt(lblEnID.Value), CInt(lblID.Value)) Then
                Charger()
                Exit Sub
            End If
            SES.sqlWBS.deleteData(CInt(lblID.Value), UserCYLAVEL.FullName)
        Catch ex As Exception
            lblWarning.Text = "Un problème est survenu lors de la suppression."
            btnYes.Enabled = False
        End Try
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Expires = -1
        lblID.Value = Request.QueryString("id")
        lblEnID.Value = Request.QueryString("enid")

        If Not IsPostBack Then
            Charger()
        End If
    End Sub

    Protected Sub btnYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnYes.Click
        Sauvegarder()
        If btnYes.Enabled Then
            ScriptManager.RegisterClientScriptBlock(UpdatePanelMain, Me.GetType(), "ButtonCloseClickScript", "<script type=""text/javascript"">closeFormTiny();</script>", False)
        End If
    End Sub

End Class
