' Supplies lookup tables for selection lists as DataTables. Each method writes a fixed SELECT into
' strSQL, passes it with a table name to c_clsSQL_SES.Fill_RO, then returns the filled table. Most
' lists expose an id and a French name aliased to nom, and keep only active, undeleted rows in
' their configured ordre, so bound controls can rely on the same id/nom columns. Unlike the header
' code, failures are rethrown as a new Exception whose message starts with the method name.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Namespace SES
Public Class Liste

    ''' <summary>
    ''' Description : Liste des bureaux
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Bureau() As DataTable

        ' A fresh table on every call, so callers never share rows between them.
        Dim myTable As New DataTable

        Try

            strSQL = "SELECT "
            strSQL &= "id, "
            strSQL &= "nom_FR AS nom "
            strSQL &= "FROM "
            strSQL &= "LST.Bureau "
            strSQL &= "WHERE "
            strSQL &= "actif=1 AND DeletedDate IS NULL "
            strSQL &= "ORDER BY "
            strSQL &= "ordre "

            c_clsSQL_SES.Fill_RO(strSQL, myTable, "Bureau")

            Return myTable

        Catch ex As Exception
            ' The new exception keeps only the message text, prefixed with where it happened; the
            ' original exception is not attached as an inner exception.
            Throw New Exception("SES.Liste.Bureau() :: " & ex.Message)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' The one list keyed by emp_no with an employe column instead of id and nom. It requires both
    ''' the active flag and the active-payroll flag to be 1.
    ''' </summary>
    Public Shared Function Employe() As DataTable

        Dim myTable As New DataTable

        Try

            strSQL = "SELECT "
            strSQL &= "emp_no, "
            strSQL &= "employe "
            strSQL &= "FROM "
            strSQL &= "dbDalrimex.vuEmploye "
            strSQL &= "WHERE "
            strSQL &= "emp_actif=1 AND emp_actif_paye=1 "
            strSQL &= "ORDER BY "
            strSQL &= "employe "

            c_clsSQL_SES.Fill_RO(strSQL, myTable, "Employe")

            Return myTable

        Catch ex As Exception
            Throw New Exception("SES.Liste.Employe() :: " & ex.Message)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Same pattern as Bureau, over the project-stage list.
    ''' </summary>
    Public Shared Function Etape() As DataTable

        Dim myTable As New DataTable

        Try

            strSQL = "SELECT "
            strSQL &= "id, "
            strSQL &= "nom_FR AS nom "
            strSQL &= "FROM "
            strSQL &= "LST.Projet_Etape "
            strSQL &= "WHERE "
            strSQL &= "actif=1 AND DeletedDate IS NULL "
            strSQL &= "ORDER BY "
            strSQL &= "ordre "

            c_clsSQL_SES.Fill_RO(strSQL, myTable, "Etape")

            Return myTable

        Catch ex As Exception
            Throw New Exception("SES.Liste.Etape() :: " & ex.Message)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Same pattern as Bureau, over the status list.
    ''' </summary>
    Public Shared Function Statut() As DataTable

        Dim myTable As New DataTable

        Try

            strSQL = "SELECT "
            strSQL &= "id, "
            strSQL &= "nom_FR AS nom "
            strSQL &= "FROM "
            strSQL &= "LST.Statut "
            strSQL &= "WHERE "
            strSQL &= "actif=1 AND DeletedDate IS NULL "
            strSQL &= "ORDER BY "
            strSQL &= "ordre "

            c_clsSQL_SES.Fill_RO(strSQL, myTable, "Statut")

            Return myTable

        Catch ex As Exception
            Throw New Exception("SES.Liste.Statut() :: " & ex.Message)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Same pattern as Bureau, over the item-kind list.
    ''' </summary>
    Public Shared Function SorteItem() As DataTable

        Dim myTable As New DataTable

        Try

            strSQL = "SELECT "
            strSQL &= "id, "
            strSQL &= "nom_FR AS nom "
            strSQL &= "FROM "
            strSQL &= "LST.Sorte_Item "
            strSQL &= "WHERE "
            strSQL &= "actif=1 AND DeletedDate IS NULL "
            strSQL &= "ORDER BY "
            strSQL &= "ordre "

            c_clsSQL_SES.Fill_RO(strSQL, myTable, "SorteItem")

            Return myTable

        Catch ex As Exception
            Throw New Exception("SES.Liste.SorteItem() :: " & ex.Message)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Same pattern as Bureau, over the rate list.
    ''' </summary>
    Public Shared Function Taux() As DataTable

        Dim myTable As New DataTable

        Try

            strSQL = "SELECT "
            strSQL &= "id, "
            strSQL &= "nom_FR AS nom "
            strSQL &= "FROM "
            strSQL &= "LST.Taux "
            strSQL &= "WHERE "
            strSQL &= "actif=1 AND DeletedDate IS NULL "
            strSQL &= "ORDER BY "
            strSQL &= "ordre "

            c_clsSQL_SES.Fill_RO(strSQL, myTable, "Taux")

            Return myTable

        Catch ex As Exception
            Throw New Exception("SES.Liste.Taux() :: " & ex.Message)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Same pattern as Bureau, over the language list.
    ''' </summary>
    Public Shared Function Langue() As DataTable

        Dim myTable As New DataTable

        Try

            strSQL = "SELECT "
            strSQL &= "id, "
            strSQL &= "nom_FR AS nom "
            strSQL &= "FROM "
            strSQL &= "LST.Langue "
            strSQL &= "WHERE "
            strSQL &= "actif=1 AND DeletedDate IS NULL "
            strSQL &= "ORDER BY "
            strSQL &= "ordre "

            c_clsSQL_SES.Fill_RO(strSQL, myTable, "Langue")

            Return myTable

        Catch ex As Exception
            Throw New Exception("SES.Liste.Langue() :: " & ex.Message)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Rates for one year, one row per class. Class id and name are aliased to id and nom so the
    ''' table binds like the other lists, and taux and ordre are added. sqlQuery's year lookup
    ''' returns a year as text in the form used here.
    ''' </summary>
    Public Shared Function TauxListeGarledor(annee As String) As DataTable

        Dim myTable As New DataTable

        Try

            strSQL = "SELECT "
            strSQL &= "classID AS id, "
            strSQL &= "classNom AS nom, "
            strSQL &= "taux, "
            strSQL &= "ordre "
            strSQL &= "FROM "
            strSQL &= "dbDalrimex.vuTaux_Garledor "
            strSQL &= "WHERE "
            ' annee is spliced into a quoted literal, so each single quote in it is doubled to
            ' stay part of the value instead of closing the literal.
            strSQL &= "annee='" & Replace(annee, "'", "''") & "' "
            strSQL &= "ORDER BY "
            strSQL &= "ordre "

            c_clsSQL_SES.Fill_RO(strSQL, myTable, "TauxListeGarledor")

            Return myTable

        Catch ex As Exception
            Throw New Exception("SES.Liste.TauxListeGarledor() :: " & ex.Message)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' No year, activity or deletion filter: every row of the employee rate view is returned,
    ''' ordered by employee name.
    ''' </summary>
    Public Shared Function TauxListeGarledor_Employe() As DataTable

        Dim myTable As New DataTable

        Try

            strSQL = "SELECT "
            strSQL &= "emp_no, "
            strSQL &= "employe AS nom, "
            strSQL &= "classNom, "
            strSQL &= "taux "
            strSQL &= "FROM "
            strSQL &= "dbDalrimex.vuTaux_Garledor_Employe "
            strSQL &= "ORDER BY "
            strSQL &= "employe "

            c_clsSQL_SES.Fill_RO(strSQL, myTable, "TauxListeGarledor_Employe")

            Return myTable

        Catch ex As Exception
            Throw New Exception("SES.Liste.TauxListeGarledor_Employe() :: " & ex.Message)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Sorted by name rather than by an ordre column, unlike the lists above.
    ''' </summary>
    Public Shared Function Discipline() As DataTable

        Dim myTable As New DataTable

        Try

            strSQL = "SELECT "
            strSQL &= "id, "
            strSQL &= "nom_FR AS nom "
            strSQL &= "FROM "
            strSQL &= "WP.Discipline "
            strSQL &= "WHERE "
            strSQL &= "actif=1 AND DeletedDate IS NULL "
            strSQL &= "ORDER BY "
            strSQL &= "nom_FR "

            c_clsSQL_SES.Fill_RO(strSQL, myTable, "Discipline")

            Return myTable

        Catch ex As Exception
            Throw New Exception("SES.Liste.Discipline() :: " & ex.Message)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Besides the sub-disciplines of DisciplineID, rows with ref_Discipline_id 0 are always
    ''' included. For DisciplineID 4 the filter becomes IN (4,0), and passing 0 gives IN (0,0).
    ''' </summary>
    Public Shared Function SousDiscipline(DisciplineID As Integer) As DataTable

        Dim myTable As New DataTable

        Try

            strSQL = "SELECT "
            strSQL &= "id, "
            strSQL &= "nom_FR AS nom "
            strSQL &= "FROM "
            strSQL &= "WP.SousDiscipline "
            strSQL &= "WHERE "
            ' DisciplineID is an Integer, so its text holds only digits and possibly a minus sign,
            ' and it goes into the statement without quotes.
            strSQL &= "ref_Discipline_id in (" & DisciplineID.ToString & ",0) AND "
            strSQL &= "actif=1 AND "
            strSQL &= "DeletedDate IS NULL "
            strSQL &= "ORDER BY "
            strSQL &= "nom_FR "

            c_clsSQL_SES.Fill_RO(strSQL, myTable, "SousDiscipline")

            Return myTable

        Catch ex As Exception
            Throw New Exception("SES.Liste.SousDiscipline() :: " & ex.Message)
        Finally

        End Try

    End Function

End Class
End Namespace
