' Looks up the year used for the rate lists from a settings table, filtered on one firm name, over
' the clsGCN_CN connection. If no row matches, the current year is returned; a database error is
' logged and gives Nothing.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Namespace SES
Public Class sqlQuery

    Public Shared Function getTauxAnnee_Garledor() As String

        Dim rw As IDataReader = Nothing
        Dim cmd As SqlCommand = Nothing

        Dim annee As String = Now.Year.ToString

        Try

            strSQL = "SELECT annee_pour_taux_garledor FROM CG_BOOTSYST WHERE firmname='Dalrimex' "

            cmd = New SqlCommand(strSQL, clsGCN_CN.GCN_ObtenirConnexion)

            rw = cmd.ExecuteReader(CommandBehavior.SingleRow)
            If rw.Read Then
                ' Read as text: a NULL becomes an empty string, not the current-year fallback.
                annee = rw("annee_pour_taux_garledor").ToString
            End If

            rw.Close()

            Return annee
        Catch ex As Exception
            ExceptionUtility.LogException(ex, "SES.Query.getTauxAnnee_Garledor")
            Return Nothing
        Finally

            If cmd IsNot Nothing Then cmd.Dispose()
            If rw IsNot Nothing Then rw.Dispose()
        End Try
    End Function


End Class
End Namespace
