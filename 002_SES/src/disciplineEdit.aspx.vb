Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports SES.SES
Imports Newtonsoft.Json

''' <summary>
''' Creates or edits a WBS item under the parent given by "parentid". A first load fills the code,
''' the name and the parent's name. Saving reloads the object, applies the text boxes and saves it.
''' </summary>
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
            ' Clears any message left by an earlier save.
            lblWarning.Text = ""
            sqlWBS.saveData(Me.oWBS, UserCYLAVEL.FullName)

        Catch ex As Exception
            lblWarning.Text = "Un problème est survenu lors de l'identification de la ligne à enregistrer."
        End Try

    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Expires = -1
        lblID.Value = Request.QueryString("id")
        lblParentID.Value = Request.QueryString("parentid")
        ' Missing query values become "0", so the CInt calls below receive a number.
        If lblID.Value = "" Then lblID.Value = "0"
        If lblParentID.Value = "" Then lblParentID.Value = "0"
        If Not Page.IsPostBack Then
            ' The second argument is always 0 on this page.
            Charger(CInt(lblID.Value), 0, CInt(lblParentID.Value))
        End If
    End Sub

    Protected Sub btnEnregistrer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnregistrer.Click
        ' The oWBS field does not survive between requests, because each request builds a new page
        ' instance, so the object is loaded again before the edits are applied.
        oWBS = sqlWBS.loadDataClass(CInt(lblID.Value), 0, CInt(lblParentID.Value))
        oWBS.Code = txtCode.Text
        oWBS.Nom = txtNom.Text
        Sauvegarder()
        ' The script is registered on the partial postback of UpdatePanelMain, so closeFormTiny
        ' runs in the browser once the response arrives.
        ScriptManager.RegisterClientScriptBlock(UpdatePanelMain, Me.GetType(), "ButtonCloseClickScript", "<script type=""text/javascript"">closeFormTiny();</script>", False)
    End Sub

End Class
