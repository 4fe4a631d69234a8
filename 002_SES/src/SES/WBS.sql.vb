Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Namespace SES
''' <summary>
''' WBS d'une estimation (table SES.SES_WBS). Un WBS de premier niveau a ref_parent_id 0; codeWBS
''' est le code complet, celui du parent suivi d'un point et du code (ex. "1.2"). La suppression
''' est logique (DeletedDate / DeletedBy) et les lectures ignorent les lignes supprimées. Les
''' erreurs sont relancées comme dans SES.Liste : une Exception portant le nom de la méthode et le
''' message d'origine.
''' </summary>
Public Class sqlWBS

    ''' <summary>
    ''' Les WBS de l'estimation triés par codeWBS : id, enID, parentID, code, codeWBS et nom.
    ''' </summary>
    Public Shared Function loadDataTable(enID As Integer) As DataTable

        Dim strSQL As String = ""
        Dim myTable As New DataTable("WBS")
        Dim cmd As SqlCommand = Nothing
        Dim da As SqlDataAdapter = Nothing

        Try

            strSQL = "SELECT "
            strSQL &= "W.id, "
            strSQL &= "W.ref_Entete_id AS enID, "
            strSQL &= "W.ref_parent_id AS parentID, "
            strSQL &= "W.code, "
            strSQL &= "W.codeWBS, "
            strSQL &= "W.nom "
            strSQL &= "FROM SES.SES_WBS AS W "
            strSQL &= "WHERE W.ref_Entete_id=@enID AND W.DeletedDate IS NULL "
            strSQL &= "ORDER BY W.codeWBS "

            cmd = New SqlCommand(strSQL, clsGCN_SES.GCN_ObtenirConnexion)
            cmd.Parameters.AddWithValue("@enID", enID)

            da = New SqlDataAdapter(cmd)
            da.Fill(myTable)

            Return myTable

        Catch ex As Exception
            Throw New Exception("SES.sqlWBS.loadDataTable() :: " & ex.Message)
        Finally
            If da IsNot Nothing Then da.Dispose()
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Avec un id : le WBS de cet id, avec le CodeWBS et le Nom de son parent (enID et parentID
    ''' reçus sont alors ignorés). Avec l'id 0 : un nouveau WBS de l'estimation enID sous parentID,
    ''' qui porte le CodeWBS et le Nom du parent. Un id introuvable (ou supprimé) donne un objet vide.
    ''' </summary>
    Public Shared Function loadDataClass(id As Integer, enID As Integer, parentID As Integer) As SES.objWBS

        Dim strSQL As String = ""
        Dim rw As IDataReader = Nothing
        Dim cmd As SqlCommand = Nothing

        Dim oWBS As New SES.objWBS

        Try

            If id <> 0 Then

                strSQL = "SELECT "
                strSQL &= "W.id, "
                strSQL &= "W.ref_Entete_id, "
                strSQL &= "W.ref_parent_id, "
                strSQL &= "W.code, "
                strSQL &= "W.codeWBS, "
                strSQL &= "W.nom, "
                strSQL &= "P.codeWBS AS parentCodeWBS, "
                strSQL &= "P.nom AS parentNom "
                strSQL &= "FROM SES.SES_WBS AS W "
                strSQL &= "LEFT JOIN SES.SES_WBS AS P ON P.id=W.ref_parent_id "
                strSQL &= "WHERE W.id=@id AND W.DeletedDate IS NULL "

                cmd = New SqlCommand(strSQL, clsGCN_SES.GCN_ObtenirConnexion)
                cmd.Parameters.AddWithValue("@id", id)

                rw = cmd.ExecuteReader(CommandBehavior.SingleRow)
                If rw.Read Then
                    oWBS.id = CInt(rw("id"))
                    oWBS.enID = CInt(rw("ref_Entete_id"))
                    oWBS.parentID = CInt(rw("ref_parent_id"))
                    oWBS.Code = rw("code").ToString
                    oWBS.CodeWBS = rw("codeWBS").ToString
                    oWBS.Nom = rw("nom").ToString
                    ' Sans parent, le LEFT JOIN donne NULL, que ToString change en chaîne vide.
                    oWBS.ParentCodeWBS = rw("parentCodeWBS").ToString
                    oWBS.ParentNom = rw("parentNom").ToString
                End If
                rw.Close()

            Else

                oWBS.enID = enID
                oWBS.parentID = parentID

                If parentID <> 0 Then
                    strSQL = "SELECT "
                    strSQL &= "W.codeWBS, "
                    strSQL &= "W.nom "
                    strSQL &= "FROM SES.SES_WBS AS W "
                    strSQL &= "WHERE W.id=@parentID AND W.DeletedDate IS NULL "

                    cmd = New SqlCommand(strSQL, clsGCN_SES.GCN_ObtenirConnexion)
                    cmd.Parameters.AddWithValue("@parentID", parentID)

                    rw = cmd.ExecuteReader(CommandBehavior.SingleRow)
                    If rw.Read Then
                        oWBS.ParentCodeWBS = rw("codeWBS").ToString
                        oWBS.ParentNom = rw("nom").ToString
                    End If
                    rw.Close()
                End If

            End If

            Return oWBS

        Catch ex As Exception
            Throw New Exception("SES.sqlWBS.loadDataClass() :: " & ex.Message)
        Finally
            If rw IsNot Nothing Then rw.Dispose()
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Id 0 : insertion sous oWBS.parentID dans l'estimation oWBS.enID; sinon mise à jour du code,
    ''' du codeWBS et du nom.
    ''' </summary>
    Public Shared Sub saveData(oWBS As SES.objWBS, userName As String)

        Dim strSQL As String = ""

        Try

            If oWBS.id = 0 Then

                strSQL = "INSERT INTO "
                strSQL &= "SES.SES_WBS "
                strSQL &= "(ref_Entete_id, ref_parent_id, code, codeWBS, nom, CreatedDate, CreatedBy) "
                strSQL &= "VALUES "
                strSQL &= "(@ref_Entete_id, @ref_parent_id, @code, @codeWBS, @nom, @CreatedDate, @CreatedBy) "

                c_clsSQL_SES.Command_Execute(strSQL,
                                          ParamSQL("@ref_Entete_id", oWBS.enID),
                                          ParamSQL("@ref_parent_id", oWBS.parentID),
                                          ParamSQL("@code", oWBS.Code.Trim),
                                          ParamSQL("@codeWBS", oWBS.CodeWBS.Trim),
                                          ParamSQL("@nom", oWBS.Nom.Trim),
                                          ParamSQL("@CreatedDate", Now),
                                          ParamSQL("@CreatedBy", userName))

            Else

                strSQL = "UPDATE "
                strSQL &= "SES.SES_WBS "
                strSQL &= "SET "
                strSQL &= "code=@code, "
                strSQL &= "codeWBS=@codeWBS, "
                strSQL &= "nom=@nom, "
                strSQL &= "UpdatedDate=@UpdatedDate, "
                strSQL &= "UpdatedBy=@UpdatedBy "
                strSQL &= "WHERE "
                strSQL &= "id=@id AND DeletedDate IS NULL "

                c_clsSQL_SES.Command_Execute(strSQL,
                                          ParamSQL("@id", oWBS.id),
                                          ParamSQL("@code", oWBS.Code.Trim),
                                          ParamSQL("@codeWBS", oWBS.CodeWBS.Trim),
                                          ParamSQL("@nom", oWBS.Nom.Trim),
                                          ParamSQL("@UpdatedDate", Now),
                                          ParamSQL("@UpdatedBy", userName))

            End If

        Catch ex As Exception
            Throw New Exception("SES.sqlWBS.saveData() :: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Suppression logique (DeletedDate / DeletedBy).
    ''' </summary>
    Public Shared Sub deleteData(id As Integer, userName As String)

        Dim strSQL As String = ""

        Try

            strSQL = "UPDATE "
            strSQL &= "SES.SES_WBS "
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
            Throw New Exception("SES.sqlWBS.deleteData() :: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' True quand au moins un WBS non supprimé a ce WBS pour parent. L'id 0 (aucun WBS) donne False.
    ''' </summary>
    Public Shared Function isWbsWithChild(id As Integer) As Boolean

        Dim strSQL As String = ""

        If id = 0 Then Return False

        Try
            strSQL = "SELECT count(id) AS total FROM SES.SES_WBS WHERE ref_parent_id=@id AND DeletedDate IS NULL"
            Return c_clsSQL_SES.Command_ExecuteReturn(strSQL, ParamSQL("@id", id)) <> 0
        Catch ex As Exception
            Throw New Exception("SES.sqlWBS.isWbsWithChild() :: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' True quand des heures (non nulles, non supprimées) de l'estimation enID sont inscrites à ce
    ''' WBS dans SES.SES_Heure.
    ''' </summary>
    Public Shared Function isWbsWithHour(enID As Integer, id As Integer) As Boolean

        Dim strSQL As String = ""

        Try
            strSQL = "SELECT count(id) AS total FROM SES.SES_Heure WHERE ref_WBS_id=@id AND ref_Entete_id=@enID AND heures<>0 AND DeletedDate IS NULL"
            Return c_clsSQL_SES.Command_ExecuteReturn(strSQL, ParamSQL("@id", id), ParamSQL("@enID", enID)) <> 0
        Catch ex As Exception
            Throw New Exception("SES.sqlWBS.isWbsWithHour() :: " & ex.Message)
        End Try

    End Function

End Class
End Namespace
