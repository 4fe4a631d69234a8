Imports Infragistics.Web.UI.EditorControls
Imports Infragistics.Web.UI.GridControls
Imports Infragistics.Web.UI.ListControls
Imports System.Web.Security

''' <summary>
''' Same hour grid as heureGarledor, plus WBS, discipline and sub-discipline lists. lblEnID holds the
''' model id taken from the query string.
''' </summary>
Public Class heureModele
    Inherits clsPageCYLAVEL

    Private c_SessionSES As clsSessionSES
    ' Variable au niveau de la page (pour dataSource)
    Dim objDS As New DataSet

    ' Decla Drop Down 
    Dim tblWBS as DataTable
    Dim tblDiscipline as DataTable
    Dim tblSousDiscipline as DataTable

#Region "Method - Votre code INIT ici ... INIT"

    Sub sessionInfo()

        ' The session must already hold the clsSessionSES created in Session_Start. It is written
        ' back after selectedMenu changes.
        c_SessionSES = Session.Item(Global_asax.cSESInfo)
        c_SessionSES.selectedMenu = clsSessionSES.menuSES.Heure
        lblSES_Info.Text = String.Format("{0} - {1}", c_SessionSES.sesID, c_SessionSES.sesTitre)

        Session.Item(Global_asax.cSESInfo) = c_SessionSES

    End Sub

    ' Return les items de tous les niveaux
    ' renvoi le dataset avec les items remplis, aucune donnee dedans
    Public Function fillData() As DataSet
        ' Builds tables Niv1, Niv2 and Niv3 from the same source with DISTINCT, so each key
        ' appears once per level. col1 and col2 start at 0.00.
        Dim strSQL As String = ""
        Dim parentColumn(1) As DataColumn
        Dim childColumn(1) As DataColumn
        objDS = Nothing
        objDS = New DataSet

        ' Lecture des items
        strSQL = "SELECT "
        strSQL &= "DISTINCT "
        strSQL &= "niv1_id, "
        strSQL &= "niv1_nom_FR AS nom, "
        strSQL &= "col1=0.00, "
        strSQL &= "col2=0.00 "
        strSQL &= "FROM "
        strSQL &= "Item.Dalrimex "

        c_clsSQL_SES.Fill_RO(strSQL, objDS, "Niv1")

        ' Definition de la cle primaire sur Niv1
        Dim primaryKeys1(0) As DataColumn
        primaryKeys1(0) = objDS.Tables("Niv1").Columns("niv1_id")
        ' Rows.Find and the relations need this key. Setting it fails if one niv1_id comes back
        ' with two different names.
        objDS.Tables("Niv1").PrimaryKey = primaryKeys1


        strSQL = "SELECT "
        strSQL &= "DISTINCT "
        strSQL &= "niv1_id, "
        strSQL &= "niv2_id, "
        strSQL &= "niv2_nom_FR AS nom, "
        strSQL &= "col1=0.00, "
        strSQL &= "col2=0.00 "
        strSQL &= "FROM "
        strSQL &= "Item.Dalrimex "

        c_clsSQL_SES.Fill_RO(strSQL, objDS, "Niv2")

        ' Definition de la cle primaire sur Niv2
        Dim primaryKeys2(1) As DataColumn
        primaryKeys2(0) = objDS.Tables("Niv2").Columns("niv1_id")
        primaryKeys2(1) = objDS.Tables("Niv2").Columns("niv2_id")
        objDS.Tables("Niv2").PrimaryKey = primaryKeys2

        ' Definition de la relation Niv1_Niv2
        objDS.Relations.Add("Niv1_Niv2", objDS.Tables("Niv1").Columns("niv1_id"), objDS.Tables("Niv2").Columns("niv1_id"))


        strSQL = "SELECT "
        strSQL &= "DISTINCT "
        strSQL &= "niv1_id, "
        strSQL &= "niv2_id, "
        strSQL &= "niv3_id, "
        strSQL &= "niv3_nom_FR AS nom, "
        strSQL &= "col1=0.00, "
        strSQL &= "col2=0.00 "
        strSQL &= "FROM "
        strSQL &= "Item.Dalrimex "

        c_clsSQL_SES.Fill_RO(strSQL, objDS, "Niv3")

        ' Definition de la cle primaire sur Niv3
        Dim primaryKeys3(2) As DataColumn
        primaryKeys3(0) = objDS.Tables("Niv3").Columns("niv1_id")
        primaryKeys3(1) = objDS.Tables("Niv3").Columns("niv2_id")
        primaryKeys3(2) = objDS.Tables("Niv3").Columns("niv3_id")
        ' UpdateData passes its Find values in this same column order.
        objDS.Tables("Niv3").PrimaryKey = primaryKeys3

        ' Definir la relation sur les 2 champs clé de Niv2 vers Niv3
        ' Definition de la relation Niv2_Niv3
        parentColumn(0) = objDS.Tables("Niv2").Columns("niv1_id")
        parentColumn(1) = objDS.Tables("Niv2").Columns("niv2_id")

        childColumn(0) = objDS.Tables("Niv3").Columns("niv1_id")
        childColumn(1) = objDS.Tables("Niv3").Columns("niv2_id")

        ' Niv3 rows attach to a Niv2 row only when both niv1_id and niv2_id match.
        objDS.Relations.Add("Niv2_Niv3", parentColumn, childColumn)

        ' La variable de session dataSES est ajoutée
        Session("DataSESHours") = objDS

        Return objDS

    End Function

    ''' <summary>
    ''' Reuses the session DataSet so edits survive postbacks; the database is read only when the
    ''' key is absent.
    ''' </summary>
    Public Sub bindGrid()

        ' Si une dataSES existe en session, il faut l'utiliser comme datasource
        If Not (Session("DataSESHours") Is Nothing) Then

            ' Il faut réassigner la dataSource a chaque fois car lors du Postback il faut recharger la hiérarchie
            whdg.DataSource = TryCast(Session("DataSESHours"), DataSet)

        Else
            whdg.DataSource = fillData()
        End If
        whdg.DataBind()

    End Sub

    ' Mise a jour de la ligne dans le dataset dataSES. Le dataset lui meme n'etant pas connecte a la source de donnee, il
    ' n'est pas mis a jour à ce stade-ci. Il faudra créer un autre DS et déterminer les lignes différentes, celles qui ont changées
    ' pour mettre a jour la source de donnee
    Private Sub UpdateData(ByVal niv1_id As String, ByVal niv2_id As String, ByVal niv3_id As String, ByVal nom As String, ByVal col1 As Decimal, ByVal col2 As Decimal)

        ' With no session DataSet, the edit is discarded.
        If System.Web.HttpContext.Current.Session("DataSESHours") Is Nothing Then
        Else

            Dim objDS As DataSet = TryCast(Session("DataSESHours"), DataSet)
            Dim datarowsearch As DataRow = Nothing


            ' A key that is not found leaves the DataSet unchanged.
            datarowsearch = objDS.Tables("Niv3").Rows.Find(New Object() {niv1_id, niv2_id, niv3_id})


            If datarowsearch Is Nothing Then
            Else

                datarowsearch("niv1_id") = niv1_id
                datarowsearch("niv2_id") = niv2_id
                datarowsearch("niv3_id") = niv3_id
                datarowsearch("nom") = nom
                datarowsearch("col1") = col1
                datarowsearch("col2") = col2

            End If
        End If

    End Sub

    ' Rempli le combo des WBS
    Public Sub fillCombo_WBS()

        ' The list depends on lblEnID, so Page_Load sets the id before this call.
        tblWBS = SES.sqlWBS.loadDataTable(lblEnID.Value)

        Dim selectedRow As DataRow

        ' Ajout d'une ligne vide        
        selectedRow = tblWBS.NewRow
        selectedRow("id") = "0"
        selectedRow("nom") = ""
        ' The blank row with id "0" makes "0" a valid SelectedValue below. Setting a value that is
        ' not among the items throws.
        tblWBS.Rows.InsertAt( selectedRow , 0 )

        ' Rempli le combo
        ddWBS.DataSource = tblWBS
        ddWBS.DataTextField = "nom"
        ddWBS.DataValueField = "id"
        ddWBS.DataBind()

        ddWBS.ClearSelection
        ddWBS.SelectedValue = "0"

    End Sub

    ' Rempli le combo des disciplines
    Public Sub fillCombo_Discipline()

        tblDiscipline = SES.Liste.Discipline

        ' Rempli le combo
        ddDiscipline.DataSource = tblDiscipline
        ddDiscipline.DataTextField = "nom"
        ddDiscipline.DataValueField = "id"
        ddDiscipline.DataBind()

        ddDiscipline.ClearSelection
        ' This needs an item with value "0" in the discipline list.
        ddDiscipline.SelectedValue = "0"

    End Sub

    ' Rempli le combo des sous-disciplines
    Public Sub fillCombo_SousDiscipline( DisciplineID as Integer )

        tblSousDiscipline = SES.Liste.SousDiscipline( DisciplineID )

        ' Rempli le combo
        ddSousDiscipline.DataSource = tblSousDiscipline
        ddSousDiscipline.DataTextField = "nom"
        ddSousDiscipline.DataValueField = "id"
        ddSousDiscipline.DataBind()

        ddSousDiscipline.ClearSelection

        ' When the list holds exactly two entries, the second one is selected; otherwise value "0"
        ' is.
        If ddSousDiscipline.Items.Count = 2 Then
            ddSousDiscipline.SelectedIndex = 1
        Else
            ddSousDiscipline.SelectedValue = "0"
        End If

    End Sub
#End Region

#Region "PageEvent - Votre code À l'interieur ... À l'interieur"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        sessionInfo()

        If Not IsPostBack Then

            ' Recupere la page a afficher (nouveau modele ou mise a jour d'un modele)
            lblEnID.Value = Request.QueryString("id")
            ' QueryString returns Nothing when id is absent. Nothing = "" is True in VB, so both
            ' the absent and the empty case become "0".
            If lblEnID.Value = "" Then
                lblEnID.Value = "0"
            End If

            ' WBS must be filled after lblEnID is set. Sub-disciplines start with id 0 to match
            ' the "0" selected in ddDiscipline.
            fillCombo_WBS
            fillCombo_Discipline
            fillCombo_SousDiscipline(0)

            ' On veut efface la derniere structure de la grille en local sinon on garde la derniere structure en memoire et on perds les nouveaux niveaux
            If Not (Session("DataSESHours") Is Nothing) Then
                Session.Remove("DataSESHours")
            End If
        End If

        ' Remplir la grille
        bindgrid()

    End Sub

#Region "Page Events"

    Private Sub Page_Error(sender As Object, e As EventArgs) Handles Me.[Error]
        Dim exc As Exception = Server.GetLastError

        ' Permet de rediriger vers une page d'erreur et envoie un courriel a l'administrateur decrivant l'erreur
        Server.Transfer("~/Errors/error.aspx?handler=Page%20%3A%20" & System.Web.HttpContext.Current.Request.Url.AbsolutePath, True)
    End Sub
#End Region

    Protected Sub whdg_RowUpdating(sender As Object, e As RowUpdatingEventArgs) Handles whdg.RowUpdating

        Dim grid As ContainerGrid = CType(sender, ContainerGrid)

        ' Level 2 is the Niv3 grid. Edits on upper levels are not stored.
        If grid.Level = 2 Then
            ' Convert.ToDecimal turns a Nothing cell into 0, but a missing id value makes ToString
            ' throw.
            UpdateData(e.Values("niv1_id").ToString(), e.Values("niv2_id").ToString(), e.Values("niv3_id").ToString(), Convert.ToString(e.Values("nom")), Convert.ToDecimal(e.Values("col1")), Convert.ToDecimal(e.Values("col2")))

        End If

    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' Rebinds from the session DataSet only; nothing is written to the database.
        bindGrid()

    End Sub

    Protected Sub ddWBS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddWBS.SelectedIndexChanged

    End Sub

    Protected Sub ddDiscipline_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddDiscipline.SelectedIndexChanged

        ' SelectedValue is a string converted implicitly to Integer, so a non-numeric value
        ' throws.
        fillCombo_SousDiscipline( ddDiscipline.SelectedValue )

    End Sub

    Protected Sub ddSousDiscipline_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddSousDiscipline.SelectedIndexChanged

        Dim SousDisciplineID As integer = ddSousDiscipline.SelectedValue

    End Sub

#End Region

End Class
