' Shows one entity's WBS rows in a grid. Each load reads the session object, marks the WBS menu as
' selected, stores it back, and reloads the grid from the database. The entity ID comes from the
' query string on the first load and is kept in a hidden field across postbacks, so the refresh
' button reuses it.
Imports System.Data
Imports System.Drawing.Printing
Imports System.Web.UI
Imports Infragistics.Web.UI.EditorControls
Imports Infragistics.Web.UI.GridControls


Public Class wbs
    Inherits System.Web.UI.Page
    Dim c_SessionSES As clsSessionSES
    Private tblWBS As DataTable

    Public Sub sessionInfo()
        c_SessionSES = Session("SESINFO")
        c_SessionSES.selectedMenu = clsSessionSES.menuSES.WBS

        lblSES_Info.Text = String.Format("{0} - {1}", c_SessionSES.sesID, c_SessionSES.sesTitre)
        Session("SESINFO") = c_SessionSES
    End Sub

    Public Sub fillGrid_WBS(ByVal enID As Integer)
        tblWBS = SES.sqlWBS.loadDataTable(enID)
        gridMain.DataSource = tblWBS
        gridMain.DataBind()
    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Expires = -1
        sessionInfo()

        If Not (IsPostBack) Then
            lblEnID.Value = Request.QueryString("id")

            ' An empty id becomes 0 so that the later CInt conversion does not throw.
            If lblEnID.Value.Trim = "" Then
                lblEnID.Value = "0"
            End If
        End If

        fillGrid_WBS(CInt(lblEnID.Value))
    End Sub

    Protected Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click

        fillGrid_WBS(CInt(lblEnID.Value))
    End Sub
End Class
