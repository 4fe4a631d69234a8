Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Namespace SES
''' <summary>
''' Taux choisis pour une estimation (table SES.SES_Taux_Garledor). Une ligne de taux standard porte
''' l'id du taux (classID) et l'employé "0000"; une ligne d'employé porte le taux 0 et le numéro de
''' l'employé. La suppression est logique (DeletedDate / DeletedBy). Les erreurs sont relancées comme
''' dans SES.Liste.
''' </summary>
Public Class sqlTaux

    ''' <summary>
    ''' Numéro d'employé des lignes de taux standard.
    ''' </summary>
    Private Const cEmpNoStandard As String = "0000"

    ''' <summary>
    ''' Les lignes d'employé sont numérotées à partir d'ici, après les taux standard.
    ''' </summary>
    Private Const cOrdreEmploye As Integer = 1000

    Public Class Garledor

        ''' <summary>
        ''' Les taux choisis de l'estimation, triés par ordre : id, tauxID, empNo, nom, taux, ordre.
        ''' </summary>
        Public Shared Function loadData(enID As Integer) As DataTable

            Dim strSQL As String = ""
            Dim myTable As New DataTable("TauxGarledor")
            Dim cmd As SqlCommand = Nothing
            Dim da As SqlDataAdapter = Nothing

            Try

                strSQL = "SELECT "
                strSQL &= "T.id, "
                strSQL &= "T.ref_taux_id AS tauxID, "
                strSQL &= "T.ref_emp_no AS empNo, "
                strSQL &= "T.nom, "
                strSQL &= "T.taux, "
                strSQL &= "T.ordre "
                strSQL &= "FROM SES.SES_Taux_Garledor AS T "
                strSQL &= "WHERE T.ref_Entete_id=@enID AND T.DeletedDate IS NULL "
                strSQL &= "ORDER BY T.ordre, T.nom "

                cmd = New SqlCommand(strSQL, clsGCN_SES.GCN_ObtenirConnexion)
                cmd.Parameters.AddWithValue("@enID", enID)

                da = New SqlDataAdapter(cmd)
                da.Fill(myTable)

                Return myTable

            Catch ex As Exception
                Throw New Exception("SES.sqlTaux.Garledor.loadData() :: " & ex.Message)
            Finally
                If da IsNot Nothing Then da.Dispose()
                If cmd IsNot Nothing Then cmd.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Ajoute un taux choisi à l'estimation.
        ''' </summary>
        Public Shared Sub saveData(userName As String, enID As Integer, tauxID As Integer, empNo As String, nom As String, taux As Decimal, ordre As Integer)

            Dim strSQL As String = ""

            Try

                strSQL = "INSERT INTO "
                strSQL &= "SES.SES_Taux_Garledor "
                strSQL &= "(ref_Entete_id, ref_taux_id, ref_emp_no, nom, taux, ordre, CreatedDate, CreatedBy) "
                strSQL &= "VALUES "
                strSQL &= "(@ref_Entete_id, @ref_taux_id, @ref_emp_no, @nom, @taux, @ordre, @CreatedDate, @CreatedBy) "

                c_clsSQL_SES.Command_Execute(strSQL,
                                          ParamSQL("@ref_Entete_id", enID),
                                          ParamSQL("@ref_taux_id", tauxID),
                                          ParamSQL("@ref_emp_no", empNo),
                                          ParamSQL("@nom", nom),
                                          ParamSQL("@taux", taux),
                                          ParamSQL("@ordre", ordre),
                                          ParamSQL("@CreatedDate", Now),
                                          ParamSQL("@CreatedBy", userName))

            Catch ex As Exception
                Throw New Exception("SES.sqlTaux.Garledor.saveData() :: " & ex.Message)
            End Try

        End Sub

    End Class

    ''' <summary>
    ''' Retire (suppression logique) un taux choisi, par son id.
    ''' </summary>
    Public Shared Sub saveDataDelete(userName As String, id As Integer)

        Dim strSQL As String = ""

        Try

            strSQL = "UPDATE "
            strSQL &= "SES.SES_Taux_Garledor "
            strSQL &= "SET "
            strSQL &= "DeletedDate=@DeletedDate, "
            strSQL &= "DeletedBy=@DeletedBy "
            strSQL &= "WHERE "
            strSQL &= "id=@id AND DeletedDate IS NULL "

            c_clsSQL_SES.Command_Execute(strSQL,
                                      ParamSQL("@id", id),
                                      ParamSQL("@DeletedDate", Now),
                                      ParamSQL("@DeletedBy", userName))

        Catch ex As Exception
            Throw New Exception("SES.sqlTaux.saveDataDelete() :: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Ordre de la prochaine ligne d'employé de l'estimation : le plus grand ordre des lignes
    ''' d'employé plus 1, ou 1001 pour la première (les taux standard gardent l'ordre de la liste).
    ''' </summary>
    Public Shared Function getTauxOrdre(enID As Integer) As Integer

        Dim strSQL As String = ""
        Dim rd As IDataReader = Nothing
        Dim cmd As SqlCommand = Nothing
        Dim ordre As Integer = cOrdreEmploye

        Try

            strSQL = "SELECT max(ordre) AS ordre FROM SES.SES_Taux_Garledor "
            strSQL &= "WHERE ref_Entete_id=@enID AND ref_emp_no<>@empNoStandard AND DeletedDate IS NULL"

            cmd = New SqlCommand(strSQL, clsGCN_SES.GCN_ObtenirConnexion)
            cmd.Parameters.AddWithValue("@enID", enID)
            cmd.Parameters.AddWithValue("@empNoStandard", cEmpNoStandard)
            rd = cmd.ExecuteReader(CommandBehavior.SingleRow)
            If rd.Read() Then
                If Not IsDBNull(rd("ordre")) Then ordre = Math.Max(CInt(rd("ordre")), cOrdreEmploye)
            End If
            rd.Close()

            Return ordre + 1

        Catch ex As Exception
            Throw New Exception("SES.sqlTaux.getTauxOrdre() :: " & ex.Message)
        Finally
            If rd IsNot Nothing Then rd.Dispose()
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try

    End Function

End Class
End Namespace
