' Edits one header record (SES.objEntete) on a web page. On the first request, Page_Load reads the
' id from the query string, fills the seven dropdowns, then loads the record into the controls. On
' later postbacks, Save rebuilds the record from the controls and the ViewState keys and writes
' it. Cancel reloads the record from the ID kept in ViewState. sessionInfo runs on every request
' and writes the SESINFO session entry back with the Parametre menu selected.
Imports System.Web.UI

Imports Infragistics.Web.UI.GridControls
Imports Infragistics.Web.UI
Imports Infragistics.Web.UI.DataSource

Imports System
Public Class paramGarledor
    Inherits clsPageCYLAVEL

    ''' <summary>
    ''' Read from Session("SESINFO") by sessionInfo on every request, then stored back after the
    ''' selected menu is changed.
    ''' </summary>
    Private c_SessionSES As clsSessionSES
    ''' <summary>
    ''' Filled by Charger or rebuilt by Sauvegarder. btnSave_Click reads its ID later in the same
    ''' request. Page fields do not survive a postback, so it lasts for one request only.
    ''' </summary>
    Private oEntete As SES.objEntete

    ''' <summary>
    ''' Each table is kept only long enough to bind its dropdown; the lists survive postbacks
    ''' through the controls themselves.
    ''' </summary>
    Private tblEmploye As DataTable
    Private tblBureau As DataTable
    Private tblEtape As DataTable
    Private tblStatut As DataTable
    Private tblSorteItem As DataTable
    Private tblTaux As DataTable
    Private tblLangue As DataTable


#Region "SessionDATA"

    ''' <summary>
    ''' Shows "sesID - sesTitre" (for example "12 - Abc"). On a first load where the header is
    ''' found, Charger replaces this text with the header's own ID and title.
    ''' </summary>
    Public Sub sessionInfo()
        c_SessionSES = Session("SESINFO")
        c_SessionSES.selectedMenu = clsSessionSES.menuSES.Parametre

        lblSES_Info.Text = String.Format("{0} - {1}", c_SessionSES.sesID, c_SessionSES.sesTitre)

        Session("SESINFO") = c_SessionSES
    End Sub

#End Region

#Region "Bd"
    ''' <summary>
    ''' When loadData returns Nothing, every control is left as it was.
    ''' </summary>
    Public Sub Charger(ByVal idValue As Integer)
        oEntete = SES.sqlEntete.loadData(idValue)

        If oEntete Is Nothing Then

        Else
            ' Label.Text is rendered as raw HTML, so the free-text title is encoded; the numeric
            ' ID needs no encoding.
            lblSES_Info.Text = oEntete.ID.ToString & " - " & Server.HtmlEncode(oEntete.Titre)

            ' These copies stay on the page, but Sauvegarder and btnCancel_Click read the keys
            ' only from ViewState.
            lblID.Value = oEntete.ID.ToString
            lblProjID.Value = oEntete.ProjID.ToString

            ' Charger stores both keys in ViewState (a successful save keeps the ID) and Sauvegarder
            ' reads them back. If they are missing, CInt turns Nothing into 0.
            ViewState("ID") = oEntete.ID
            ViewState("ProjID") = oEntete.ProjID

            txtProjNo.Text = oEntete.ProjNo
            txtProjTitre.Text = oEntete.ProjTitre
            txtProjChargerProjet.Text = oEntete.ProjChargerProjet
            txtCientNom.Text = oEntete.ClientNom
            txtClientContact.Text = oEntete.ClientContact
            txtCode.Text = oEntete.Code
            txtTitre.Text = oEntete.Titre
            ' These need the lists already bound by Charger_Combo, which Page_Load calls first;
            ' ASP.NET list controls reject a SelectedValue that is not among their items.
            ddEmploye.SelectedValue = oEntete.EmpNo
            ddBureau.SelectedValue = oEntete.BureauID.ToString
            ddEtape.SelectedValue = oEntete.EtapeID.ToString
            ddStatut.SelectedValue = oEntete.StatutID.ToString
            ddSorteItem.SelectedValue = oEntete.SorteItemID.ToString
            ddTaux.SelectedValue = oEntete.TauxID.ToString
            ddLangue.SelectedValue = oEntete.LangueID.ToString

            wdDateProposition.Value = oEntete.DateProposition
            wdCreationDate.Value = oEntete.CreationDate
            txtCreationPar.Text = oEntete.CreationPar

            txtDescription.Text = oEntete.Description

            txtPourcEscompte.Value = oEntete.PourcEscompte
            txtPourcImprevue.Value = oEntete.PourcImprevue
            txtPourcMajDepense.Value = oEntete.PourcMajDepense
            txtPourcMajSousTraitant.Value = oEntete.PourcMajSousTraitant
        End If

    End Sub

    ''' <summary>
    ''' Builds a new object from the controls alone, so every shown field is written, not only the
    ''' ones the user changed.
    ''' </summary>
    Public Sub Sauvegarder()
        oEntete = New SES.objEntete

        oEntete.ID = CInt(ViewState("ID"))
        oEntete.ProjID = CInt(ViewState("ProjID"))

        oEntete.ProjNo = txtProjNo.Text
        oEntete.ProjTitre = txtProjTitre.Text
        oEntete.ProjChargerProjet = txtProjChargerProjet.Text
        oEntete.ClientNom = txtCientNom.Text
        oEntete.ClientContact = txtClientContact.Text
        oEntete.Code = txtCode.Text
        oEntete.Titre = txtTitre.Text
        ' The employee list uses the string column emp_no as its value, so it is copied without
        ' conversion.
        oEntete.EmpNo = ddEmploye.SelectedValue
        ' An empty SelectedValue, when no item is selected, makes CInt throw, and the request ends
        ' in Page_Error.
        oEntete.BureauID = CInt(ddBureau.SelectedValue)
        oEntete.EtapeID = CInt(ddEtape.SelectedValue)
        oEntete.StatutID = CInt(ddStatut.SelectedValue)
        oEntete.SorteItemID = CInt(ddSorteItem.SelectedValue)
        oEntete.TauxID = CInt(ddTaux.SelectedValue)
        oEntete.LangueID = CInt(ddLangue.SelectedValue)

        ' Under VB conversion rules, CDate(Nothing) gives the default Date (midnight, 1 January of
        ' year 1) and CDec(Nothing) gives 0, so empty inputs are saved as those values rather than
        ' failing.
        oEntete.DateProposition = CDate(wdDateProposition.Value)
        oEntete.CreationDate = CDate(wdCreationDate.Value)
        oEntete.CreationPar = txtCreationPar.Text

        oEntete.Description = txtDescription.Text

        oEntete.PourcEscompte = CDec(txtPourcEscompte.Value)
        oEntete.PourcImprevue = CDec(txtPourcImprevue.Value)
        oEntete.PourcMajDepense = CDec(txtPourcMajDepense.Value)
        oEntete.PourcMajSousTraitant = CDec(txtPourcMajSousTraitant.Value)

        ' saveData returns "" on success and its error message otherwise.
        lblWarning.Text = SES.sqlEntete.saveData(oEntete, UserCYLAVEL.FullName)
    End Sub

    ''' <summary>
    ''' Must run before Charger, which selects values in these lists. It runs only on the first
    ''' request; after that, the bound items persist on postbacks.
    ''' </summary>
    Public Sub Charger_Combo()
        fillCombo_Employe()
        fillCombo_Bureau()
        fillCombo_Etape()
        fillCombo_Statut()
        fillCombo_TypeArticle()
        fillCombo_Modele()
        fillCombo_Langue()
    End Sub

    ''' <summary>
    ''' Each fill binds the text and value columns, then clears the selection so nothing stays
    ''' picked until Charger sets the record's value.
    ''' </summary>
    Public Sub fillCombo_Employe()
        tblEmploye = SES.Liste.Employe()

        ddEmploye.DataSource = tblEmploye
        ddEmploye.DataTextField = "employe"
        ddEmploye.DataValueField = "emp_no"
        ddEmploye.DataBind()
        ddEmploye.ClearSelection()
    End Sub

    Public Sub fillCombo_Bureau()
        tblBureau = SES.Liste.Bureau()

        ddBureau.DataSource = tblBureau
        ddBureau.DataTextField = "nom"
        ddBureau.DataValueField = "id"
        ddBureau.DataBind()
        ddBureau.ClearSelection()
    End Sub

    Public Sub fillCombo_Etape()
        tblEtape = SES.Liste.Etape()

        ddEtape.DataSource = tblEtape
        ddEtape.DataTextField = "nom"
        ddEtape.DataValueField = "id"
        ddEtape.DataBind()
        ddEtape.ClearSelection()
    End Sub

    Public Sub fillCombo_Statut()
        tblStatut = SES.Liste.Statut()

        ddStatut.DataSource = tblStatut
        ddStatut.DataTextField = "nom"
        ddStatut.DataValueField = "id"
        ddStatut.DataBind()
        ddStatut.ClearSelection()
    End Sub

    Public Sub fillCombo_TypeArticle()
        tblSorteItem = SES.Liste.SorteItem()

        ddSorteItem.DataSource = tblSorteItem
        ddSorteItem.DataTextField = "nom"
        ddSorteItem.DataValueField = "id"
        ddSorteItem.DataBind()
        ddSorteItem.ClearSelection()
        ' Styled inactive and disabled, so the loaded value is shown but cannot be changed here;
        ' the same holds for Taux and Langue.
        ddSorteItem.CssClass = "ComboInactif"
        ddSorteItem.Enabled = False
    End Sub

    Public Sub fillCombo_Modele()
        tblTaux = SES.Liste.Taux()

        ddTaux.DataSource = tblTaux
        ddTaux.DataTextField = "nom"
        ddTaux.DataValueField = "id"
        ddTaux.DataBind()
        ddTaux.ClearSelection()
        ddTaux.CssClass = "ComboInactif"
        ddTaux.Enabled = False
    End Sub

    Public Sub fillCombo_Langue()
        tblLangue = SES.Liste.Langue()

        ddLangue.DataSource = tblLangue
        ddLangue.DataTextField = "nom"
        ddLangue.DataValueField = "id"
        ddLangue.DataBind()
        ddLangue.ClearSelection()
        ddLangue.CssClass = "ComboInactif"
        ddLangue.Enabled = False
    End Sub

#End Region

    ''' <summary>
    ''' Pre-save check: btnSave_Click stops when this returns non-empty text. As written, it always
    ''' returns "".
    ''' </summary>
    Public Function getWarningMessage() As String
        Dim functionReturnValue As String = ""


        Return functionReturnValue
    End Function

#Region "Standard"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' An expiry of -1 makes the response expire at once, so the browser fetches a fresh copy
        ' instead of using a cached one.
        Response.Expires = -1

        sessionInfo()

        If Not IsPostBack Then
            ' A blank id becomes 0: "?id=" gives 0 and "?id=42" gives 42. A non-numeric id makes
            ' CInt throw.
            lblID.Value = Request.QueryString("id")

            If lblID.Value.Trim = "" Then
                lblID.Value = "0"
            End If

            ' Set before Charger, so the ID stays recorded even when no header is found.
            ViewState("ID") = CInt(lblID.Value)

            Charger_Combo()

            Charger(CInt(lblID.Value))
        End If

    End Sub

    Private Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.[Error]
        Dim objErr As Exception

        objErr = Server.GetLastError()
        ' The handler value decodes to "Page : " followed by the current path; passing True keeps
        ' the form and query data during the transfer.
        Server.Transfer("~/Errors/error.aspx?handler=Page%20%3A%20" & System.Web.HttpContext.Current.Request.Url.AbsolutePath, True)
    End Sub

    ''' <summary>
    ''' Stops at the first non-empty warning, either from the check or from saveData. The
    ''' confirmation box appears only after both pass.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        lblWarning.Text = getWarningMessage()

        If lblWarning.Text <> "" Then Exit Sub

        Sauvegarder()
        If lblWarning.Text <> "" Then Exit Sub
        ' An insert wrote its new key into oEntete.ID: the next Save and Cancel take that header.
        ViewState("ID") = oEntete.ID

        ' The panel stays visible until btnBoxClose_Click hides it.
        lblboxMessage.Text = "Enregisté avec succès!"
        pnlBoxMessage.Visible = True
    End Sub

    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Discards unsaved edits by reloading from the stored ID, which after a successful save is
        ' the saved header's key.
        Charger(CInt(ViewState("ID")))
    End Sub

    Protected Sub btnBoxClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBoxClose.Click
        pnlBoxMessage.Visible = False
    End Sub
#End Region

End Class
