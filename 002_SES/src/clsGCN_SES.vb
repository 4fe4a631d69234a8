''' <summary>
''' Gives each thread its own database connection, held in a shared Hashtable keyed by the thread
''' and created lazily with the connection string and provider set by
''' GCN_AffecterInformationsConnexion, which therefore has to be called first. Transactions are
''' begun on that per-thread connection, and committing or rolling back closes it, while
''' GCN_ObtenirConnexion reopens it on the next call. GCN_TrouverPlusGrandId runs a MAX query on the
''' same connection, with its criteria passed as parameters inside the caller's transaction, to
''' compute the next id.
''' </summary>
Public Class clsGCN_SES
    Private Shared _StrConnexion As String = ""
    ''' <summary>
    ''' Holds one entry per thread, and the entry stays, open or closed, until GCN_LibererConnection
    ''' removes it.
    ''' </summary>
    Private Shared _Connections As New Hashtable()
    Private Shared _typeConnexion As GCN_TypeConnexion
    Private Shared _Transaction As New Hashtable()
    Public Enum GCN_TypeConnexion
        OleDb
        Sql
    End Enum

    Public P_serveur_SQL As String = "dbserver.example"
    Public P_Database_Active As String = "Dalrimex"


    Public Shared Function GCN_ObtenirConnexion() As IDbConnection
        Dim conn As IDbConnection

        ' The lock covers both the check and the add, so two threads cannot insert at the same
        ' moment; an existing connection keeps the string it was created with.
        SyncLock _Connections
            If _Connections.Contains(Threading.Thread.CurrentThread) Then
                conn = CType(_Connections(Threading.Thread.CurrentThread), IDbConnection)
            Else
                conn = GCN_ObtenirNouvelleConnexion()
                conn.ConnectionString = _StrConnexion
                _Connections.Add(Threading.Thread.CurrentThread, conn)
            End If
        End SyncLock

        ' A connection left closed by a commit or rollback is opened again before it is returned.
        If conn.State = ConnectionState.Closed Then
            conn.Open()
        End If

        Return conn
    End Function

    ''' <summary>
    ''' With no entry for the current thread this does nothing; otherwise the next
    ''' GCN_ObtenirConnexion starts from a new connection.
    ''' </summary>
    Public Shared Sub GCN_LibererConnection()
        If _Connections.Contains(Threading.Thread.CurrentThread) Then
            Dim conn As IDbConnection = CType(_Connections(Threading.Thread.CurrentThread), IDbConnection)
            conn.Close()
            SyncLock _Connections
                _Connections.Remove(Threading.Thread.CurrentThread)
            End SyncLock
        End If
    End Sub

    Public Shared Sub GCN_AffecterInformationsConnexion(ByVal connStr As String, ByVal typeConn As GCN_TypeConnexion)
        _StrConnexion = connStr
        _typeConnexion = typeConn
    End Sub

    Private Shared Function GCN_ObtenirNouvelleConnexion() As IDbConnection
        Dim conn As IDbConnection

        ' Before any settings are assigned the field is zero, which selects OleDb; an undefined
        ' value lands in Case Else and gets SqlClient.
        Select Case _typeConnexion
            Case GCN_TypeConnexion.OleDb
                conn = New OleDb.OleDbConnection()
            Case GCN_TypeConnexion.Sql
                conn = New SqlClient.SqlConnection()
            Case Else
                conn = New SqlClient.SqlConnection()
        End Select

        Return conn
    End Function

    Public Shared Function GCN_Obtenir_type_connection() As GCN_TypeConnexion
        Return _typeConnexion
    End Function

    ''' <summary>
    ''' Opens the thread's connection first if needed, so the transaction belongs to the calling
    ''' thread's connection.
    ''' </summary>
    Public Shared Function GCN_BeginTrans() As IDbTransaction
        Dim conn As IDbConnection = GCN_ObtenirConnexion()

        Return conn.BeginTransaction
    End Function

    Public Shared Function GCN_CommitTrans(ByVal trans As IDbTransaction) As Boolean
        Try
            Dim conn As IDbConnection = GCN_ObtenirConnexion()
            trans.Commit()
            conn.Close()

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Errors from the rollback or the close are caught and turned into False; if the rollback
    ''' fails, the connection is left open.
    ''' </summary>
    Public Shared Function GCN_RollbackTrans(ByVal trans As IDbTransaction) As Boolean
        Try
            Dim conn As IDbConnection = GCN_ObtenirConnexion()
            trans.Rollback()
            conn.Close()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function GCN_CreerParam(ByVal nom As String, ByVal valeur As Object, ByVal dbComm As IDbCommand) As IDataParameter
        Dim param As IDataParameter = dbComm.CreateParameter

        param.ParameterName = nom
        param.Value = valeur
        dbComm.Parameters.Add(param)

        Return param
    End Function

    ''' <summary>
    ''' DbType is assigned after Value, so the explicit type is the one left in effect.
    ''' </summary>
    Public Shared Function GCN_CreerParam(ByVal nom As String, ByVal valeur As Object, ByVal dbComm As IDbCommand, ByVal TypeDonnee As DbType) As IDataParameter
        Dim param As IDataParameter = dbComm.CreateParameter

        param.ParameterName = nom
        param.Value = valeur
        param.DbType = TypeDonnee

        dbComm.Parameters.Add(param)

        Return param
    End Function

    Public Shared Function GCN_TrouverPlusGrandId(ByVal nomTable As String, ByVal nomChamp As String, ByVal trans As IDbTransaction) As Integer
        Return GCN_TrouverPlusGrandId(nomTable, nomChamp, New String() {}, New String() {}, trans)
    End Function


    ''' <summary>
    ''' Turns one criterion into one-element arrays for the general overload.
    ''' </summary>
    Public Shared Function GCN_TrouverPlusGrandId(ByVal nomTable As String, ByVal nomChamp As String, ByVal nomChampCritere1 As String, ByVal valeurCritere1 As Object, ByVal trans As IDbTransaction) As Integer
        Return GCN_TrouverPlusGrandId(nomTable, nomChamp, New String() {nomChampCritere1}, New Object() {valeurCritere1}, trans)
    End Function

    Public Shared Function GCN_TrouverPlusGrandId(ByVal nomTable As String, ByVal nomChamp As String, ByVal nomChampCritere As String(), ByVal valeurCritere As Object(), ByVal trans As IDbTransaction) As Integer
        Dim comm As IDbCommand
        Dim nbInserer As Integer = -1
        Dim objId As Object

        If nomChampCritere.Length <> valeurCritere.Length Then
            Throw New Exception("Le nombre de valeur de critère doit être égale au nombre de nom de critère.")
        End If

        comm = GCN_ObtenirConnexion.CreateCommand()
        ' Enlisting in trans is needed because that transaction is open on this very connection.
        comm.Transaction = trans


        Dim strSQL As New System.Text.StringBuilder
        strSQL.Append("SELECT MAX(" & nomChamp & ") as LastId FROM " & nomTable)

        If nomChampCritere.Length > 0 Then
            strSQL.Append(" WHERE ")
            For i As Integer = 0 To nomChampCritere.Length - 1
                strSQL.Append(nomChampCritere(i))
                strSQL.Append(" = @Critere")
                strSQL.Append((i + 1).ToString)
                GCN_CreerParam("@Critere" & (i + 1).ToString, valeurCritere(i), comm)
                ' " And " goes only between conditions, never after the last one.
                If i < nomChampCritere.Length - 1 Then
                    strSQL.Append(" And ")
                End If
            Next
        End If

        comm.CommandText = strSQL.ToString()
        objId = comm.ExecuteScalar

        ' An empty match set makes MAX return NULL, read here as DBNull, so numbering starts at 1.
        If objId IsNot System.DBNull.Value Then
            nbInserer = CInt(objId) + 1
        Else
            nbInserer = 1
        End If

        Return nbInserer
    End Function
End Class
