' An ASP.NET page that attaches rates to one header record, identified by the "id" query string.
' On the first request it keeps that id in the hidden field lblID, loads the header and binds
' three grids: a rate list built from a query, an employee rate list, and the rates already
' attached to the header. Each add or delete button walks the selected rows of the source or
' destination grid, saves or deletes each one through sqlTaux, clears the selection and rebinds
' the destination grid. Postbacks read the header id back from lblID.
Imports SES.SES

Public Class tauxGarledor : Inherits clsPageCYLAVEL
    Private c_SessionSES As clsSessionSES
    Private oEntete As objEntete

    Dim tblTauxListe As DataTable
    Dim tblTauxListeEmploye As DataTable
    Dim tblTauxSelectionner As DataTable

    ''' <summary>
    ''' Runs on every request, before the IsPostBack check, so the rates menu is marked and the
    ''' label is filled on postbacks too; the changed object is stored back under "SESINFO".
    ''' </summary>
    Sub sessionInfo()
        c_SessionSES = Session("SESINFO")
        c_SessionSES.selectedMenu = clsSessionSES.menuSES.Taux

        lblSES_Info.Text = c_SessionSES.sesID & " - " & c_SessionSES.sesTitre

        Session("SESINFO") = c_SessionSES
    End Sub

    ''' <summary>
    ''' If the header cannot be loaded, no grid is bound; otherwise the destination grid is loaded
    ''' with the header's own ID rather than idValue.
    ''' </summary>
    Public Sub Charger(ByVal idValue As Integer)
        oEntete = sqlEntete.loadData(idValue)

        If (oEntete Is Nothing) Then
            Exit Sub
        End If

        fillGrid_Taux()
        fillGrid_TauxEmploye()
        fillGrid_TauxSelectionner(oEntete.ID)
    End Sub

    Sub fillGrid_Taux()
        tblTauxListe = Liste.TauxListeGarledor(sqlQuery.getTauxAnnee_Garledor)

        gridTauxListe.DataSource = tblTauxListe
        gridTauxListe.DataBind()
    End Sub
    Sub fillGrid_TauxEmploye()
        tblTauxListeEmploye = Liste.TauxListeGarledor_Employe

        gridTauxListeEmploye.DataSource = tblTauxListeEmploye
        gridTauxListeEmploye.DataBind()
    End Sub
    Sub fillGrid_TauxSelectionner(ByVal enID As Integer)
        tblTauxSelectionner = sqlTaux.Garledor.loadData(enID)

        gridDestination.DataSource = tblTauxSelectionner
        gridDestination.DataBind()
    End Sub

    ''' <summary>
    ''' Always returns an empty string.
    ''' </summary>
    Public Function getWarningMessage() As String
        Dim sMessage As String = ""

        Return sMessage
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Makes the response expire at once, so the browser does not show a cached copy of the
        ' page.
        Response.Expires = -1
        sessionInfo()

        If Not IsPostBack Then
            lblID.Value = Request.QueryString("id")
            ' A blank id becomes "0" so that the CInt call below gets a number.
            If lblID.Value.Trim = "" Then
                lblID.Value = "0"
            End If
            Charger(CInt(lblID.Value))
        End If
    End Sub

    Private Sub Page_Error(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Error
        Dim ex As Exception = Server.GetLastError()
        ' The page path is appended after "Page : " in the handler value, and passing True keeps
        ' the form and query string collections during the transfer.
        Server.Transfer("~/Errors/error.aspx?handler=Page%20%3A%20" & System.Web.HttpContext.Current.Request.Url.AbsolutePath, True)

    End Sub

    ''' <summary>
    ''' Each selected rate row is saved with its own id, name, rate and "ordre" value; the string
    ''' argument is "0000" for every row.
    ''' </summary>
    Protected Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim iID As Integer = CInt(lblID.Value)
        Dim iTauxID As Integer = 0
        Dim sTauxOrdre As String = "0000"
        Dim sTauxNom As String = ""
        Dim iTauxOrdre As Integer = 0

        Dim dTaux As Decimal = 0
        Dim dEscompte As Decimal = 0

        iTauxOrdre = 0
        ' With no rows selected, nothing is saved, but the destination grid is still rebound.
        For i = 0 To gridTauxListe.Behaviors.Selection.SelectedRows.Count - 1
            iTauxID = CType(gridTauxListe.Behaviors.Selection.SelectedRows(i).Items.FindItemByKey("id").Value, Integer)
            sTauxNom = gridTauxListe.Behaviors.Selection.SelectedRows(i).Items.FindItemByKey("nom").Text
            dTaux = CType(gridTauxListe.Behaviors.Selection.SelectedRows(i).Items.FindItemByKey("taux").Value, Decimal)
            dEscompte = Tools.getEscompteTaux(sqlEntete.getPourcEscompte(iID), dTaux)

            iTauxOrdre = CType(gridTauxListe.Behaviors.Selection.SelectedRows(i).Items.FindItemByKey("ordre").Value, Integer)

            sqlTaux.Garledor.saveData(UserCYLAVEL.FullName, iID, iTauxID, sTauxOrdre, sTauxNom, dTaux, iTauxOrdre)
        Next
        gridTauxListe.Behaviors.Selection.SelectedRows.Clear()
        fillGrid_TauxSelectionner(iID)
    End Sub

    Protected Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim iTauxID As Integer = 0

        For i = 0 To gridDestination.Behaviors.Selection.SelectedRows.Count - 1
            ' Reads the id cell's Text rather than its Value, so the displayed text must convert
            ' to an Integer.
            iTauxID = CType(gridDestination.Behaviors.Selection.SelectedRows(i).Items.FindItemByKey("id").Text, Integer)

            sqlTaux.saveDataDelete(UserCYLAVEL.FullName, iTauxID)
        Next
        gridDestination.Behaviors.Selection.SelectedRows.Clear()
        fillGrid_TauxSelectionner(CInt(lblID.Value))
    End Sub

    ''' <summary>
    ''' Unlike btnAdd, passes 0 as the rate id, puts the employee number where btnAdd passes "0000",
    ''' and asks sqlTaux for the order value for each row.
    ''' </summary>
    Protected Sub btnAddEmploye_Click(sender As Object, e As EventArgs) Handles btnAddEmploye.Click
        Dim iID As Integer = CInt(lblID.Value)
        Dim iTauxID As String = ""
        Dim sTauxOrdre As String = "0000"
        Dim sEmpNom As String = ""
        Dim sErrMess As String = ""
        Dim iTauxOrdre As Integer = 0

        Dim dTaux As Decimal = 0
        Dim dEscompte As Decimal = 0

        iTauxOrdre = 0
        sErrMess = ""
        For i = 0 To gridTauxListeEmploye.Behaviors.Selection.SelectedRows.Count - 1
            iTauxID = gridTauxListeEmploye.Behaviors.Selection.SelectedRows(i).Items.FindItemByKey("emp_no").Value.ToString
            sEmpNom = gridTauxListeEmploye.Behaviors.Selection.SelectedRows(i).Items.FindItemByKey("nom").Text
            dTaux = CType(gridTauxListeEmploye.Behaviors.Selection.SelectedRows(i).Items.FindItemByKey("taux").Value, Decimal)
            dEscompte = Tools.getEscompteTaux(sqlEntete.getPourcEscompte(iID), dTaux)

            iTauxOrdre = sqlTaux.getTauxOrdre(iID)

            ' Rows with a rate of zero or less are not saved; their names are gathered for the
            ' message box instead.
            If dTaux > 0 Then
                sqlTaux.Garledor.saveData(UserCYLAVEL.FullName, iID, 0, iTauxID, sEmpNom, dTaux, iTauxOrdre)
            Else
                sErrMess = sErrMess & sEmpNom & ", "
            End If
        Next
        gridTauxListeEmploye.Behaviors.Selection.SelectedRows.Clear()
        fillGrid_TauxSelectionner(iID)
        If sErrMess.Trim <> "" Then
            ' Removes the trailing separator, so "A, B, " becomes "A, B".
            sErrMess = sErrMess.Substring(0, sErrMess.Length - 2)

            lblboxMessage2.Text = sErrMess
            pnlBoxMessage.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Does the same as btnDelete on the destination grid's selected rows.
    ''' </summary>
    Protected Sub btnDeleteEmploye_Click(sender As Object, e As EventArgs) Handles btnDeleteEmploye.Click
        Dim iTauxID As Integer = 0

        For i = 0 To gridDestination.Behaviors.Selection.SelectedRows.Count - 1
            iTauxID = CType(gridDestination.Behaviors.Selection.SelectedRows(i).Items.FindItemByKey("id").Text, Integer)

            sqlTaux.saveDataDelete(UserCYLAVEL.FullName, iTauxID)
        Next
        gridDestination.Behaviors.Selection.SelectedRows.Clear()
        fillGrid_TauxSelectionner(CInt(lblID.Value))
    End Sub

    Protected Sub btnBoxClose_Click(sender As Object, e As EventArgs) Handles btnBoxClose.Click
        ' Hides the panel that btnAddEmploye shows when some rows were skipped.
        pnlBoxMessage.Visible = False
    End Sub
End Class
