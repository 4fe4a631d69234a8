Imports SES
Imports System.Web.Services
Imports SES.SES
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.UI
Imports System.Web.HttpContext
Imports Infragistics.UI
Imports Infragistics.WebUI.UltraWebGrid

Namespace Global.QUASATOR
''' <summary>
''' Edit dialog for one WBS element, which is loaded on the first request and saved when the save
''' button is clicked.
''' </summary>
Public Class wbsEdit
    Inherits clsPageCYLAVEL

    Private objDS As New DataSet
    ''' <summary>
    ''' Set by Charger and replaced by Sauvegarder; the page instance is rebuilt on each request, so
    ''' it does not carry over between postbacks.
    ''' </summary>
    Private oWBS As objWBS

    ''' <summary>
    ''' Fills the form from the loaded element and keeps the parent's code in a hidden field, so
    ''' that Sauvegarder can build the full code on postback.
    ''' </summary>
    Public Sub Charger(ByVal idValue As Integer, ByVal enIdValue As Integer, ByVal parentIdValue As Integer)
        '-----------------------------------------
        'import de l'élément
        '----------------------------------------- 
        oWBS = sqlWBS.loadDataClass(idValue, enIdValue, parentIdValue)
        txtCode.Text = oWBS.Code
        txtNom.Text = oWBS.Nom
        ' The parent is shown as code and name, e.g. "1.2 : Etude".
        txtParent.Text = oWBS.ParentCodeWBS + " : " + oWBS.ParentNom
        lblParentCodeWBS.Value = oWBS.ParentCodeWBS

        'si, l'élément à ajouter est au niveau 1, cacher le parent
        If parentIdValue = 0 Then
            ' A parentIdValue of 0 means a top-level element, which has no parent to show.
            lblParent.Visible = False
            txtParent.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Builds the element from the hidden fields and text boxes rather than from oWBS.
    ''' </summary>
    Public Sub Sauvegarder()
        '-----------------------------------------
        'sauvegarde des données
        '-----------------------------------------

        Try
            Me.lblWarning.Text = ""

            oWBS = New objWBS()
            ' CInt throws on a non-numeric query value; the Catch then reports the failure.
            oWBS.id = CInt(lblID.Value)
            oWBS.enID = CInt(lblEnID.Value)
            oWBS.Code = Me.txtCode.Text
            oWBS.Nom = Me.txtNom.Text
            oWBS.parentID = CInt(Me.lblParentID.Value)
            oWBS.ParentCodeWBS = lblParentCodeWBS.Value

            'si le parent est 0, alors c'est l'étape 1
            If oWBS.parentID = 0 Then
                oWBS.CodeWBS = txtCode.Text
            Else
                ' Parent code "1.2" with code "3" gives "1.2.3".
                oWBS.CodeWBS = oWBS.ParentCodeWBS + "." + txtCode.Text
            End If

            sqlWBS.saveData(oWBS, UserCYLAVEL.FullName)

        Catch ex As Exception
            ' Any exception, from parsing or from saveData, leaves this message for
            ' btnEnregistrer_Click to detect.
            Me.lblWarning.Text = "Un problème est survenu lors de l'identification de la ligne à enregistrer."
        End Try
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        ' The response expires at once, so the browser does not reuse a cached copy.
        Response.Expires = -1

        ' The hidden fields are refreshed from the query string on every request, postbacks
        ' included.
        lblID.Value = Request.QueryString("id")
        lblEnID.Value = Request.QueryString("enid")
        lblParentID.Value = Request.QueryString("parentid")

        ' Missing parameters become "0", so the later CInt calls get a number.
        If lblID.Value = "" Then lblID.Value = "0"
        If lblEnID.Value = "" Then lblEnID.Value = "0"
        If lblParentID.Value = "" Then lblParentID.Value = "0"

        ' Data is loaded only on the first request, so a postback keeps the user's edits.
        If Not Page.IsPostBack Then
            Charger(CInt(lblID.Value), CInt(lblEnID.Value), CInt(lblParentID.Value))
            Me.txtCode.Focus()
        End If

    End Sub

    Protected Sub btnEnregistrer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnregistrer.Click
        '-----------------------------------------
        'sauvegarde & fermeture du dialogue        '
        '-----------------------------------------  

        Me.lblWarning.Text = ""

        'contrôle les champs obligatoires
        If txtCode.Text.Trim = "" Then
            ' Both checks run, so the user sees every missing field at once.
            Me.lblWarning.Text = "· Vous devez entrer un code."
        End If

        If Me.txtNom.Text.Trim = "" Then
            If lblWarning.Text = "" Then
                Me.lblWarning.Text = "· Vous devez entrer une description."
            Else
                Me.lblWarning.Text = Me.lblWarning.Text + "<br />· Vous devez entrer une description."
            End If
        End If

        If Me.lblWarning.Text.Trim = "" Then
            Sauvegarder()
            ' A failed save leaves its message in lblWarning, and the dialog stays open.
            If Me.lblWarning.Text = "" Then ScriptManager.RegisterClientScriptBlock(UpdatePanelMain, Me.GetType(), "ButtonCloseClickScript", "<script type=""text/javascript"">closeFormTiny();</script>", False)
        End If
    End Sub
End Class
End Namespace
