Imports Infragistics.Web.UI.EditorControls
Imports Infragistics.Web.UI.GridControls
Imports Infragistics.Web.UI.ListControls

''' <summary>
''' Shows the three-level item hierarchy in a hierarchical grid and keeps hour edits in a session
''' DataSet under "DataSESHours".
''' </summary>
Public Class heureGarledor
    Inherits clsPageCYLAVEL

    Private c_SessionSES As clsSessionSES
    ' Variable au niveau de la page (pour dataSource)
    Dim objDS As New DataSet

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
        ' Builds tables Niv1, Niv2 and Niv3 from the same source. Each level is read with
        ' DISTINCT, so a parent appears once per key, and col1 and col2 start at 0.00 on every
        ' row.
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
        ' Rows.Find and the relations below need this key. Setting it fails if one niv1_id comes
        ' back with two different names.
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

        ' A Niv3 row belongs to a Niv2 row only when both niv1_id and niv2_id match, so one
        ' niv2_id under two niv1_id values stays separate.
        objDS.Relations.Add("Niv2_Niv3", parentColumn, childColumn)

        ' La variable de session dataSES est ajoutée
        Session("DataSESHours") = objDS

        Return objDS

    End Function

    ''' <summary>
    ''' Reuses the session DataSet when present so edits survive postbacks. The database is read
    ''' only when the key is absent.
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
#End Region

#Region "PageEvent - Votre code À l'interieur ... À l'interieur"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        sessionInfo()

        ' Postbacks keep the cached DataSet; only a first load rebuilds it from the source.
        If Not IsPostBack Then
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

        ' Level 2 is the Niv3 grid, counting Niv1 as level 0. Edits made on the upper levels are
        ' not stored.
        If grid.Level = 2 Then
            ' Convert.ToDecimal turns a Nothing cell into 0, but a missing id value makes ToString
            ' throw.
            UpdateData(e.Values("niv1_id").ToString(), e.Values("niv2_id").ToString(), e.Values("niv3_id").ToString(), Convert.ToString(e.Values("nom")), Convert.ToDecimal(e.Values("col1")), Convert.ToDecimal(e.Values("col2")))

        End If

    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' Rebinds from the session DataSet only; nothing here writes to the database.
        bindGrid()

    End Sub

#End Region

End Class
