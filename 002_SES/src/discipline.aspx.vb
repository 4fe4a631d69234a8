Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Infragistics.Web.UI.GridControls


''' <summary>
''' Lists the active disciplines and their sub-disciplines in the grid whdg. The DataSet is cached
''' in Session("DataSESDiscipline"), so a postback rebinds from that cache without querying again. A
''' first page load or the Refresh button clears the cache, which forces fillData to run again.
''' </summary>
Public Class discipline
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Session state for this page: sessionInfo loads it from Session("SESINFO"), updates the menu
    ''' selection and then stores it back.
    ''' </summary>
    Dim c_SessionSES As clsSessionSES
    Dim tblWBS As DataTable
    Dim objDS As New DataSet


#Region "Textbox Calendar"

    ''' <summary>
    ''' Requires Session("SESINFO") to hold a clsSessionSES; if it is empty, c_SessionSES is Nothing
    ''' and the first property assignment throws a NullReferenceException.
    ''' </summary>
    Public Sub sessionInfo()
        c_SessionSES = Session("SESINFO")
        c_SessionSES.selectedMenu = clsSessionSES.menuSES.Administrateur
        c_SessionSES.selectedMenuAdministrateur = clsSessionSES.menuAdministrateurSES.Discipline
        Me.lblSES_Info.Text = String.Format("{0} - {1}", c_SessionSES.sesID, c_SessionSES.sesTitre)
        Session("SESINFO") = c_SessionSES
    End Sub

    ''' <summary>
    ''' Builds both tables with the same filter: active, not deleted, a non-empty French name, id
    ''' other than 0, sorted by that name. Each table is keyed on id, they are linked by a relation,
    ''' and the result is cached in the session for bindGrid.
    ''' </summary>
    Public Function fillData() As DataSet
        Dim str_Sql As String = ""

        'Discipline
        Dim dataid(1) As DataColumn
        Dim dataidSous(1) As DataColumn

        ' A new DataSet on each call means the tables and the relation are created only once;
        ' adding the relation name a second time to the same DataSet would throw.
        objDS = Nothing
        objDS = New DataSet

        str_Sql = "SELECT "
        str_Sql &= "id, "
        str_Sql &= "nom_FR AS nom, "
        str_Sql &= "actif "
        str_Sql &= "FROM "
        str_Sql &= "WP.Discipline "
        str_Sql &= "WHERE "
        str_Sql &= "id<>0 "
        str_Sql &= "AND "
        str_Sql &= "actif=1 "
        str_Sql &= "AND "
        str_Sql &= "DeletedDate IS NULL "
        str_Sql &= "AND "
        str_Sql &= "nom_FR <>'' "
        str_Sql &= "ORDER BY nom_FR"

        Call c_clsSQL_SES.Fill_RO(str_Sql, objDS, "Discipline")
        Dim dataid1(0) As DataColumn
        ' Setting id as the primary key lets rows be found by id; a duplicate id in the query
        ' result would throw here.
        dataid1(0) = objDS.Tables("Discipline").Columns("id")
        objDS.Tables("Discipline").PrimaryKey = dataid1

        ''SousDiscipline
        str_Sql = "SELECT "
        str_Sql &= "id, "
        str_Sql &= "ref_Discipline_id, "
        str_Sql &= "nom_FR AS nom, "
        str_Sql &= "actif "
        str_Sql &= "FROM "
        str_Sql &= "WP.SousDiscipline "
        str_Sql &= "WHERE "
        str_Sql &= "id<>0 "
        str_Sql &= "AND "
        str_Sql &= "actif=1 "
        str_Sql &= "AND "
        str_Sql &= "DeletedDate IS NULL "
        str_Sql &= "AND "
        str_Sql &= "nom_FR <>'' "
        str_Sql &= "ORDER BY nom_FR"

        Call c_clsSQL_SES.Fill_RO(str_Sql, objDS, "SousDiscipline")
        Dim dataid2(0) As DataColumn
        dataid2(0) = objDS.Tables("SousDiscipline").Columns("id")
        objDS.Tables("SousDiscipline").PrimaryKey = dataid2

        'Relations (sans contrainte : une sous-discipline active peut relever d'une discipline inactive)
        objDS.Relations.Add("Discipline_SousDiscipline", objDS.Tables("Discipline").Columns("id"), objDS.Tables("SousDiscipline").Columns("ref_Discipline_id"), False)

        ' bindGrid and later postbacks reuse this cached copy until Page_Load or btnRefresh_Click
        ' removes it.
        Session("DataSESDiscipline") = objDS

        Return objDS
    End Function

#End Region

#Region "OWC Grid Data Binding"

    ''' <summary>
    ''' If the cache is empty, fillData both loads and caches the data. TryCast gives Nothing if the
    ''' session entry is not a DataSet.
    ''' </summary>
    Public Sub bindGrid()
        If Session("DataSESDiscipline") IsNot Nothing Then
            Me.whdg.DataSource = TryCast(Session("DataSESDiscipline"), DataSet)
        Else
            Me.whdg.DataSource = fillData()
        End If
        Me.whdg.DataBind()
    End Sub

#End Region


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A negative expiry makes the browser treat the page as already expired, so it asks the
        ' server again instead of showing a cached copy.
        Response.Expires = -1

        Call sessionInfo()

        If Not IsPostBack Then 'This code section will only execute on initial load of the page.
            If Session("DataSESDiscipline") IsNot Nothing Then 'Also, make sure we remove out the Session that holds our DataSet.
                Session.Remove("DataSESDiscipline")
            End If
        End If

        ' This runs on every request, so the grid is rebound on each postback from the cache.
        Call bindGrid()
    End Sub

    Protected Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
        ' With the cache gone, bindGrid has to call fillData, which reads current rows from the
        ' database.
        Session.Remove("DataSESDiscipline")
        Call bindGrid()
    End Sub
End Class
