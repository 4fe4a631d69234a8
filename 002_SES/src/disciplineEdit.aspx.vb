Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports SES.SES
Imports Newtonsoft.Json

Public Class disciplineEdit
    Inherits clsPageCYLAVEL

    Dim objDS As New DataSet
    Dim oWBS As objWBS

    Public Sub Charger(idValue As Integer, enIdValue As Integer, parentIdValue As Integer)
        oWBS = sqlWBS.loadDataClass(idValue, enIdValue, parentIdValue)

        txtCode.Text = oWBS.Code
        txtNom.Text = oWBS.Nom
        lblParentNom.Text = oWBS.ParentNom

    End Sub

    Public Sub Sauvegarder()
        Try
            lblWarning.Text = ""
            sqlWBS.saveData(Me.oWBS, UserCYLAVEL.FullName)

        Catch ex As Exception
            lblWarning.Text = "Un problème est survenu lors de l'identification de la ligne à enregistrer."
        End Try

    End Sub


End Class
