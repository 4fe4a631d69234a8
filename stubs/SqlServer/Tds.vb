' Stand-in for SQL Server (the TDS listener) that hands statements to PostgreSQL.
' This file: one client connection. It speaks the part of TDS 7.x (MS-TDS) that System.Data.SqlClient
' uses: PRELOGIN (no encryption), LOGIN7, SQL batches, RPC (sp_executesql and procedures by name),
' transaction manager requests and attention; answers with COLMETADATA/ROW/DONE/ERROR/ENVCHANGE tokens.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text
Imports Npgsql
Imports NpgsqlTypes


''' <summary>
''' Serves one client connection: each TDS message is read whole, dispatched by packet type to
''' prelogin, login, batch, RPC or transaction handling, and the tokens those handlers write into
''' outBuf go back through Flush as one reply, the last DONE losing its MORE bit. Statements are
''' translated by TSql and run on a PostgreSQL connection opened at login with the client's
''' credentials. tx, catalog and noCount carry session state between requests. Unlike SQL Server,
''' requests are handled strictly one at a time, and each result set is read in full before any of
''' it is sent.
''' </summary>
Public Class Session
    Public Shared PgHost As String = "127.0.0.1", PgPort As Integer = 5432, PgDatabase As String = "sqlserver"
    Public Shared Trace As Boolean = Environment.GetEnvironmentVariable("SQLSERVER_STANDIN_TRACE") = "1"
    Private Shared txCounter As Long = 0
    Private Shared ReadOnly Base1900 As New DateTime(1900, 1, 1)

    Private ReadOnly cli As TcpClient, ns As NetworkStream
    Private pg As NpgsqlConnection, tx As NpgsqlTransaction, txId As Long
    Private catalog As String = "", loginCatalog As String = "", user As String = ""
    Private noCount As Boolean, tdsVersion As UInteger = &H74000004UI
    Private ReadOnly outBuf As New MemoryStream, w As BinaryWriter
    Private lastDone As Long = -1, packetId As Byte = 1
    Private packetSize As Integer = 4096

    Public Sub New(c As TcpClient)
        cli = c : ns = c.GetStream() : w = New BinaryWriter(outBuf, Encoding.Unicode)
    End Sub

    Private Sub Log(msg As String)
        Console.Error.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff") & " [" & user & "/" & catalog & "] " & msg)
    End Sub

#Region " Packets "
    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte, got As Integer = 0
        While got < n
            Dim r As Integer = ns.Read(b, got, n - got)
            If r <= 0 Then Return Nothing
            got += r
        End While
        Return b
    End Function

    ''' <summary>Reads one message (one or more packets up to end-of-message).</summary>
    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream, first As Boolean = True
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return Nothing
            If first Then type = h(0) : status = h(1) : first = False
            Dim body = ReadExact(h(2) * 256 + h(3) - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Exit Do
        Loop
        Return ms.ToArray()
    End Function

    ''' <summary>Sends the buffered tokens as a tabular-result message; the last DONE loses its MORE bit.</summary>
    Private Sub Flush()
        If lastDone >= 0 Then
            Dim b = outBuf.GetBuffer()
            b(CInt(lastDone) + 1) = CByte(b(CInt(lastDone) + 1) And &HFE)
        End If
        Dim data = outBuf.ToArray(), pos As Integer = 0
        Do
            Dim n As Integer = Math.Min(packetSize - 8, data.Length - pos), last As Boolean = (pos + n >= data.Length)
            ' The SPID field is always 0 here, whereas SQL Server puts the session id there.
            Dim h As Byte() = {4, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, packetId, 0}
            packetId = CByte((packetId + 1) And 255)
            ns.Write(h, 0, 8) : ns.Write(data, pos, n) : pos += n
            If last Then Exit Do
        Loop
        outBuf.SetLength(0) : lastDone = -1
    End Sub
#End Region

#Region " Tokens "
    Private Sub BVarChar(s As String)
        w.Write(CByte(s.Length)) : w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub EnvChange(type As Byte, newV As Byte(), oldV As Byte())
        w.Write(CByte(&HE3)) : w.Write(CUShort(3 + newV.Length + oldV.Length))
        w.Write(type) : w.Write(CByte(newV.Length)) : w.Write(newV) : w.Write(CByte(oldV.Length)) : w.Write(oldV)
    End Sub

    Private Sub EnvString(type As Byte, newV As String, oldV As String)
        Dim n = Encoding.Unicode.GetBytes(newV), o = Encoding.Unicode.GetBytes(oldV)
        w.Write(CByte(&HE3)) : w.Write(CUShort(3 + n.Length + o.Length))
        w.Write(type) : w.Write(CByte(newV.Length)) : w.Write(n) : w.Write(CByte(oldV.Length)) : w.Write(o)
    End Sub

    ''' <summary>DONE (FD), DONEPROC (FE) or DONEINPROC (FF); written with MORE, cleared by Flush on the last one.</summary>
    Private Sub Done(token As Byte, status As Integer, curCmd As Integer, rows As Long)
        w.Flush() : lastDone = outBuf.Position
        w.Write(token) : w.Write(CUShort(status Or 1)) : w.Write(CUShort(curCmd)) : w.Write(rows)
    End Sub

    Private Sub ErrorToken(number As Integer, cls As Byte, msg As String)
        If msg.Length > 4000 Then msg = msg.Substring(0, 4000)
        Dim srv As String = "SQLSTANDIN"
        w.Write(CByte(&HAA)) : w.Write(CUShort(4 + 1 + 1 + 2 + msg.Length * 2 + 1 + srv.Length * 2 + 1 + 4))
        ' The state is always 1, the procedure name empty and the line number 1, where SQL Server
        ' reports the real state, procedure and line.
        w.Write(number) : w.Write(CByte(1)) : w.Write(cls)
        w.Write(CUShort(msg.Length)) : w.Write(Encoding.Unicode.GetBytes(msg))
        BVarChar(srv) : w.Write(CByte(0)) : w.Write(1)
    End Sub

    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}   ' SQL_Latin1_General_CP1_CI_AS
#End Region

#Region " Main loop "
    Public Sub Run()
        Try
            Do
                Dim type As Byte, status As Byte
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                If (status And &H18) <> 0 AndAlso pg IsNot Nothing Then ResetSession((status And &H8) <> 0)
                Select Case type
                    Case &H12 : Prelogin()
                    Case &H10 : If Not Login(msg) Then Flush() : Exit Do
                    Case &H1 : Batch(msg)
                    Case &H3 : Rpc(msg)
                    Case &HE : TransactionManager(msg)
                    ' An attention is only acknowledged with DONE_ATTN. Each request runs to
                    ' completion before the next message is read, so nothing is cancelled, whereas
                    ' SQL Server stops the running request.
                    Case &H6 : Done(&HFD, &H20, 0, 0)
                    Case Else : Log("unsupported packet type " & type) : Exit Do
                End Select
                Flush()
                If pg IsNot Nothing AndAlso pg.State <> Data.ConnectionState.Open Then Exit Do
            Loop
        Catch ex As Exception
            If Not TypeOf ex Is IOException Then Log("session ended: " & ex.ToString())
        Finally
            Try
                If pg IsNot Nothing Then pg.Dispose()
            Catch
            End Try
            cli.Close()
        End Try
    End Sub

    Private Sub Prelogin()
        ' options VERSION, ENCRYPTION (NOT_SUP), INSTOPT, MARS, then terminator
        Dim data As Byte()() = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        ' ENCRYPTION is answered as not supported, so no TLS is ever negotiated; SQL Server offers
        ' encryption, and a client that requires it fails here.
        Dim ids As Byte() = {0, 1, 2, 4}, off As Integer = ids.Length * 5 + 1
        For i As Integer = 0 To ids.Length - 1
            w.Write(ids(i)) : w.Write(CByte(off >> 8)) : w.Write(CByte(off And 255)) : w.Write(CByte(0)) : w.Write(CByte(data(i).Length))
            off += data(i).Length
        Next
        w.Write(CByte(&HFF))
        For Each d In data : w.Write(d) : Next
    End Sub

    Private Shared Function U16(b As Byte(), o As Integer) As Integer
        Return b(o) Or (CInt(b(o + 1)) << 8)
    End Function

    Private Function Login(b As Byte()) As Boolean
        tdsVersion = BitConverter.ToUInt32(b, 4)
        Dim str = Function(o As Integer) Encoding.Unicode.GetString(b, U16(b, o), U16(b, o + 2) * 2)
        user = str(40)
        Dim pw = New Byte(U16(b, 46) * 2 - 1) {}
        For i As Integer = 0 To pw.Length - 1
            Dim x As Integer = b(U16(b, 44) + i) Xor &HA5
            pw(i) = CByte(((x << 4) And &HF0) Or (x >> 4))
        Next
        Dim password As String = Encoding.Unicode.GetString(pw)
        loginCatalog = str(68) : catalog = loginCatalog
        Dim reqSize As Integer = CInt(BitConverter.ToUInt32(b, 8)) : reqSize = If(reqSize = 0, 4096, Math.Max(512, reqSize))
        Try
            Dim csb As New NpgsqlConnectionStringBuilder With {.Host = PgHost, .Port = PgPort, .Database = PgDatabase,
                .Username = user, .Password = password, .SearchPath = TSql.DboSchema(catalog) & ",public",
                .CommandTimeout = 0, .ApplicationName = "sqlserver-standin"}
            pg = New NpgsqlConnection(csb.ToString())
            pg.Open()
        Catch ex As PostgresException When ex.SqlState.StartsWith("28")
            Log("login failed: " & ex.MessageText)
            ErrorToken(18456, 14, "Login failed for user '" & user & "'.") : Done(&HFD, 2, 0, 0)
            Return False
        Catch ex As Exception
            Log("login failed: " & ex.Message)
            ErrorToken(18456, 14, "Login failed for user '" & user & "'. " & ex.Message) : Done(&HFD, 2, 0, 0)
            Return False
        End Try
        If Not CatalogExists(catalog) Then
            ErrorToken(4060, 11, "Cannot open database """ & catalog & """ requested by the login. The login failed.") : Done(&HFD, 2, 0, 0)
            Return False
        End If
        EnvString(1, catalog, "master")
        EnvChange(7, Collation, New Byte() {})
        ' LOGINACK: interface, TDS version (big-endian), program name, version
        Dim prog As String = "Microsoft SQL Server"
        w.Write(CByte(&HAD)) : w.Write(CUShort(1 + 4 + 1 + prog.Length * 2 + 4)) : w.Write(CByte(1))
        w.Write(CByte(tdsVersion >> 24)) : w.Write(CByte((tdsVersion >> 16) And 255)) : w.Write(CByte((tdsVersion >> 8) And 255)) : w.Write(CByte(tdsVersion And 255))
        BVarChar(prog) : w.Write(New Byte() {15, 0, 7, &HD0})
        EnvString(4, reqSize.ToString(), "4096")
        Done(&HFD, 0, 0, 0)
        packetSize = Math.Min(reqSize, 8000)
        Log("login ok")
        Return True
    End Function

    ''' <summary>A catalog exists when its dbo schema does; refreshes the catalog list of the translator.</summary>
    Private Function CatalogExists(cat As String) As Boolean
        Using cmd As New NpgsqlCommand("SELECT nspname FROM pg_namespace WHERE nspname LIKE '%\_dbo'", pg)
            Using r = cmd.ExecuteReader()
                SyncLock TSql.Catalogs
                    TSql.Catalogs.Clear()
                    While r.Read() : TSql.Catalogs.Add(r.GetString(0).Substring(0, r.GetString(0).Length - 4)) : End While
                End SyncLock
            End Using
        End Using
        SyncLock TSql.Catalogs
            Return cat = "" OrElse TSql.Catalogs.Contains(cat)
        End SyncLock
    End Function

    Private Sub UseCatalog(cat As String)
        If cat.Equals(catalog, StringComparison.OrdinalIgnoreCase) Then Return
        If Not CatalogExists(cat) Then Throw New ApplicationException("Database '" & cat & "' does not exist. Make sure that the name is entered correctly.")
        Using cmd As New NpgsqlCommand("SELECT set_config('search_path', @p, false)", pg)
            cmd.Parameters.AddWithValue("p", TSql.DboSchema(cat) & ",public") : cmd.ExecuteNonQuery()
        End Using
        EnvString(1, cat, catalog) : catalog = cat
    End Sub

    ''' <summary>
    ''' Resets only NOCOUNT, the database and, with the RESETCONNECTION bit, the open transaction;
    ''' SQL Server's connection reset also restores the other SET options and drops temporary
    ''' tables.
    ''' </summary>
    Private Sub ResetSession(withTx As Boolean)
        If withTx AndAlso tx IsNot Nothing Then
            Try : tx.Rollback() : Catch : End Try
            tx = Nothing
        End If
        noCount = False
        Try : UseCatalog(loginCatalog) : Catch : End Try
        EnvChange(18, New Byte() {}, New Byte() {})
    End Sub

    ''' <summary>Skips ALL_HEADERS (TDS 7.2+) and returns where the payload starts.</summary>
    Private Shared Function SkipHeaders(b As Byte()) As Integer
        If b.Length >= 4 Then
            Dim n As Integer = BitConverter.ToInt32(b, 0)
            If n >= 4 AndAlso n <= b.Length AndAlso n < 1024 Then Return n
        End If
        Return 0
    End Function
#End Region

#Region " Requests "
    Private Sub Batch(b As Byte())
        Dim p As Integer = SkipHeaders(b)
        Dim sql As String = Encoding.Unicode.GetString(b, p, b.Length - p)
        If Not RunText(sql, Nothing, False) Then
            Done(&HFD, 2, 0, 0)
        ElseIf lastDone < 0 Then
            Done(&HFD, 0, 0, 0)
        End If
    End Sub

    ''' <summary>Runs every statement of a T-SQL text; stops at the first error (sent as ERROR). False on error.</summary>
    Private Function RunText(sql As String, prms As List(Of NpgsqlParameter), inProc As Boolean) As Boolean
        Dim stmts As List(Of List(Of Tok))
        Try
            stmts = TSql.SplitStatements(TSql.Tokenize(sql))
        Catch ex As Exception
            ErrorToken(102, 15, "Incorrect syntax: " & ex.Message) : Return False
        End Try
        ' Each statement is translated just before it runs, and the text stops at the first error.
        ' SQL Server parses the whole batch first, so a syntax error there runs nothing, and it
        ' continues past most statement-level run-time errors.
        For Each s In stmts
            Dim st As Stmt
            Try
                st = TSql.Translate(s, catalog)
            Catch ex As Exception
                ErrorToken(102, 15, "Incorrect syntax near '" & TSql.Emit(s) & "': " & ex.Message) : Return False
            End Try
            If Trace Then Log(st.Kind.ToString() & " " & st.Sql & st.Arg)
            Try
                Select Case st.Kind
                    Case Act.Noop
                    Case Act.NoCount : noCount = st.Flag
                    Case Act.Use : UseCatalog(st.Arg)
                    ' BEGIN TRAN inside an open transaction does nothing, and no ENVCHANGE is sent
                    ' for it; SQL Server counts nesting in @@TRANCOUNT and reports a newly begun
                    ' transaction to the client.
                    Case Act.BeginTx : If tx Is Nothing Then tx = pg.BeginTransaction()
                    Case Act.CommitTx : If tx IsNot Nothing Then tx.Commit() : tx = Nothing
                    Case Act.RollbackTx : If tx IsNot Nothing Then tx.Rollback() : tx = Nothing
                    Case Act.IdentityOff : IdentityResync(st.Arg)
                    Case Else
                        If Not Exec(st.Sql, st.Names, prms, inProc) Then Return False
                End Select
            Catch ex As Exception
                SendError(ex, st.Sql) : Return False
            End Try
        Next
        Return True
    End Function

    ''' <summary>After SET IDENTITY_INSERT t OFF: the identity sequence goes past the largest id inserted.</summary>
    Private Sub IdentityResync(table As String)
        Dim col As Object
        Using cmd As New NpgsqlCommand("SELECT attname FROM pg_attribute WHERE attrelid = CAST(@t AS regclass) AND attidentity <> ''", pg)
            cmd.Parameters.AddWithValue("t", table) : col = cmd.ExecuteScalar()
        End Using
        If col Is Nothing Then Return
        Dim sql As String = "SELECT setval(pg_get_serial_sequence(@t, @c), (SELECT coalesce(max(""" & CStr(col) & """), 0) + 1 FROM " & table & "), false)"
        Using cmd As New NpgsqlCommand(sql, pg)
            cmd.Parameters.AddWithValue("t", table) : cmd.Parameters.AddWithValue("c", CStr(col)) : cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub SendError(ex As Exception, sql As String)
        Dim pe = TryCast(ex, PostgresException)
        ' Only a few SQLSTATEs map to SQL Server error numbers; anything else goes out as 50000,
        ' and every error as severity 16, so clients that branch on other numbers or severities
        ' see values SQL Server would not send.
        Dim num As Integer = 50000
        If pe IsNot Nothing Then
            Select Case pe.SqlState
                Case "42P01" : num = 208
                Case "42703" : num = 207
                Case "23505" : num = 2627
                Case "23503" : num = 547
                Case "23502" : num = 515
                Case "22012" : num = 8134
                Case "42601" : num = 102
            End Select
        End If
        Dim msg As String = If(pe IsNot Nothing, pe.MessageText, ex.Message)
        Log("error " & num & ": " & msg & " in: " & sql)
        ErrorToken(num, 16, msg)
    End Sub

    ''' <summary>Runs one PostgreSQL statement and sends its result set and DONE. False (ERROR sent) on failure.</summary>
    Private Function Exec(sql As String, names As Dictionary(Of String, String), prms As List(Of NpgsqlParameter), inProc As Boolean) As Boolean
        Dim sp As Boolean = tx IsNot Nothing AndAlso Not tx.IsCompleted
        For attempt As Integer = 0 To 1
            Try
                If sp Then tx.Save("standin_sp")
                Using cmd As New NpgsqlCommand(sql, pg)
                    For Each p In If(prms, New List(Of NpgsqlParameter))
                        ' a string PostgreSQL cannot type from its use alone (@p IS NULL) goes again as text
                        Dim ty = If(attempt = 1 AndAlso p.NpgsqlDbType = NpgsqlDbType.Unknown, NpgsqlDbType.Text, p.NpgsqlDbType)
                        cmd.Parameters.Add(New NpgsqlParameter(p.ParameterName, ty) With {.Value = p.Value})
                    Next
                    Using r = cmd.ExecuteReader()
                        Do
                            If r.FieldCount > 0 Then SendRows(r, names)
                        Loop While r.NextResult()
                    End Using
                    Dim stt = cmd.Statements(0), curCmd As Integer = 0
                    Select Case stt.StatementType
                        Case StatementType.Select : curCmd = &HC1
                        Case StatementType.Insert : curCmd = &HC3
                        Case StatementType.Delete : curCmd = &HC4
                        Case StatementType.Update : curCmd = &HC5
                    End Select
                    Done(If(inProc, &HFF, &HFD), If(curCmd <> 0 AndAlso Not noCount, &H10, 0), curCmd, CLng(stt.Rows))
                End Using
                If sp Then tx.Release("standin_sp")
                Return True
            Catch ex As Exception
                If sp Then
                    Try : tx.Rollback("standin_sp") : Catch : End Try
                End If
                Dim pe = TryCast(ex, PostgresException)
                If attempt = 0 AndAlso pe IsNot Nothing AndAlso (pe.SqlState = "42P18" OrElse pe.SqlState = "42P08") Then Continue For
                SendError(ex, sql)
                Return False
            End Try
        Next
        Return False
    End Function
#End Region

#Region " Result sets "
    Private Enum Kd
        Int
        Bit
        Flt
        Dec
        Dtm
        Guid
        Str
        Bin
    End Enum

    Private Class Col
        Public Name As String, K As Kd, Size As Integer, Prec As Integer = 38, Scale As Integer, Plp As Boolean
    End Class

    ''' <summary>
    ''' Column types come from the .NET type of each value, not from the declared column. Every
    ''' column is flagged nullable with user type 0, strings become nvarchar(4000) or nvarchar(max),
    ''' dates become datetime in 1/300-second units and decimals length 17, whereas SQL Server
    ''' describes the declared types.
    ''' </summary>
    Private Sub SendRows(r As Data.IDataReader, names As Dictionary(Of String, String))
        Dim n As Integer = r.FieldCount, cols(n - 1) As Col, npr = TryCast(r, NpgsqlDataReader)
        Dim schema = If(npr Is Nothing, Nothing, npr.GetColumnSchema())
        For i As Integer = 0 To n - 1
            Dim c As New Col With {.Name = TSql.Restore(r.GetName(i), names)}
            Dim t As Type = r.GetFieldType(i)
            If t Is GetType(Short) Then : c.K = Kd.Int : c.Size = 2
            ElseIf t Is GetType(Integer) Then : c.K = Kd.Int : c.Size = 4
            ElseIf t Is GetType(Long) Then : c.K = Kd.Int : c.Size = 8
            ElseIf t Is GetType(Byte) Then : c.K = Kd.Int : c.Size = 1
            ElseIf t Is GetType(Boolean) Then : c.K = Kd.Bit : c.Size = 1
            ElseIf t Is GetType(Single) Then : c.K = Kd.Flt : c.Size = 4
            ElseIf t Is GetType(Double) Then : c.K = Kd.Flt : c.Size = 8
            ElseIf t Is GetType(Decimal) Then
                c.K = Kd.Dec : c.Size = 17
                If schema IsNot Nothing AndAlso schema(i).NumericPrecision.HasValue AndAlso schema(i).NumericPrecision.Value > 0 Then c.Prec = Math.Min(38, schema(i).NumericPrecision.Value) : c.Scale = If(schema(i).NumericScale, 0)
            ElseIf t Is GetType(DateTime) Then : c.K = Kd.Dtm : c.Size = 8
            ElseIf t Is GetType(System.Guid) Then : c.K = Kd.Guid : c.Size = 16
            ElseIf t Is GetType(Byte()) Then : c.K = Kd.Bin
            Else : c.K = Kd.Str
            End If
            cols(i) = c
        Next
        Dim rows As New List(Of Object())
        While r.Read()
            Dim v(n - 1) As Object
            For i As Integer = 0 To n - 1
                If r.IsDBNull(i) Then Continue For
                Select Case cols(i).K
                    Case Kd.Str : v(i) = If(TypeOf r.GetValue(i) Is String, r.GetString(i), Convert.ToString(r.GetValue(i), CultureInfo.InvariantCulture))
                        If CStr(v(i)).Length > 4000 Then cols(i).Plp = True
                    Case Kd.Dec
                        Dim d As Decimal = r.GetDecimal(i) : v(i) = d
                        cols(i).Scale = Math.Max(cols(i).Scale, (Decimal.GetBits(d)(3) >> 16) And 255)
                    Case Kd.Bin : v(i) = r.GetValue(i) : If CType(v(i), Byte()).Length > 8000 Then cols(i).Plp = True
                    Case Else : v(i) = r.GetValue(i)
                End Select
            Next
            rows.Add(v)
        End While
        ' COLMETADATA
        w.Write(CByte(&H81)) : w.Write(CUShort(n))
        For Each c In cols
            w.Write(0UI) : w.Write(CUShort(1))                                 ' user type, flags (nullable)
            Select Case c.K
                Case Kd.Int : w.Write(CByte(&H26)) : w.Write(CByte(c.Size))
                Case Kd.Bit : w.Write(CByte(&H68)) : w.Write(CByte(1))
                Case Kd.Flt : w.Write(CByte(&H6D)) : w.Write(CByte(c.Size))
                Case Kd.Dec : w.Write(CByte(&H6A)) : w.Write(CByte(17)) : w.Write(CByte(Math.Max(c.Prec, c.Scale))) : w.Write(CByte(c.Scale))
                Case Kd.Dtm : w.Write(CByte(&H6F)) : w.Write(CByte(8))
                Case Kd.Guid : w.Write(CByte(&H24)) : w.Write(CByte(16))
                Case Kd.Str : w.Write(CByte(&HE7)) : w.Write(CUShort(If(c.Plp, &HFFFF, 8000))) : w.Write(Collation)
                Case Kd.Bin : w.Write(CByte(&HA5)) : w.Write(CUShort(If(c.Plp, &HFFFF, 8000)))
            End Select
            BVarChar(c.Name)
        Next
        For Each v In rows
            w.Write(CByte(&HD1))
            For i As Integer = 0 To n - 1
                WriteValue(cols(i), v(i))
            Next
        Next
    End Sub

    Private Sub WriteValue(c As Col, v As Object)
        If c.K = Kd.Str OrElse c.K = Kd.Bin Then
            If v Is Nothing Then
                If c.Plp Then w.Write(ULong.MaxValue) Else w.Write(UShort.MaxValue)
                Return
            End If
            Dim bytes As Byte() = If(c.K = Kd.Str, Encoding.Unicode.GetBytes(CStr(v)), CType(v, Byte()))
            If c.Plp Then
                w.Write(CULng(bytes.Length))
                If bytes.Length > 0 Then w.Write(CUInt(bytes.Length)) : w.Write(bytes)
                w.Write(0UI)
            Else
                w.Write(CUShort(bytes.Length)) : w.Write(bytes)
            End If
            Return
        End If
        If v Is Nothing Then w.Write(CByte(0)) : Return
        w.Write(CByte(c.Size))
        Select Case c.K
            Case Kd.Int
                Select Case c.Size
                    Case 1 : w.Write(Convert.ToByte(v))
                    Case 2 : w.Write(Convert.ToInt16(v))
                    Case 4 : w.Write(Convert.ToInt32(v))
                    Case Else : w.Write(Convert.ToInt64(v))
                End Select
            Case Kd.Bit : w.Write(CByte(If(CBool(v), 1, 0)))
            Case Kd.Flt : If c.Size = 4 Then w.Write(Convert.ToSingle(v)) Else w.Write(Convert.ToDouble(v))
            Case Kd.Dtm
                Dim d As DateTime = CDate(v)
                Dim days As Integer = CInt((d.Date - Base1900).TotalDays)
                Dim ticks As Long = CLng(Math.Round(d.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))
                If ticks >= 300L * 86400 Then days += 1 : ticks = 0
                w.Write(days) : w.Write(CUInt(ticks))
            Case Kd.Guid : w.Write(CType(v, System.Guid).ToByteArray())
            Case Kd.Dec
                Dim d As Decimal = CDec(v), bits = Decimal.GetBits(d)
                Dim m As BigInteger = (New BigInteger(CUInt(bits(2))) << 64) + (New BigInteger(CUInt(bits(1))) << 32) + New BigInteger(CUInt(bits(0)))
                m *= BigInteger.Pow(10, c.Scale - ((bits(3) >> 16) And 255))
                w.Write(CByte(If(d < 0, 0, 1)))
                Dim mb = m.ToByteArray(), buf(15) As Byte
                Array.Copy(mb, buf, Math.Min(16, mb.Length))
                w.Write(buf)
        End Select
    End Sub
#End Region

#Region " RPC "
    Private Sub Rpc(b As Byte())
        Dim p As Integer = SkipHeaders(b)
        Dim nameLen As Integer = U16(b, p) : p += 2
        Dim proc As String
        If nameLen = &HFFFF Then
            Dim id As Integer = U16(b, p) : p += 2
            ' Only procedure id 10, sp_executesql, is known by number. Other ids become "#id" and
            ' are called as a function of that name, where SQL Server runs its built-in procedures
            ' such as sp_prepexec.
            proc = If(id = 10, "sp_executesql", "#" & id)
        Else
            proc = Encoding.Unicode.GetString(b, p, nameLen * 2) : p += nameLen * 2
        End If
        p += 2                                                                  ' option flags
        Dim prms As New List(Of NpgsqlParameter), ok As Boolean = True
        Try
            While p < b.Length AndAlso b(p) <> &H80 AndAlso b(p) <> &HFF
                prms.Add(ReadParam(b, p))
            End While
        Catch ex As Exception
            ErrorToken(8016, 16, "Unsupported RPC parameter: " & ex.Message) : ok = False
        End Try
        Dim bare As String = proc.Substring(proc.LastIndexOf("."c) + 1).Trim("["c, "]"c)
        If ok Then
            If Trace Then Log("RPC " & proc)
            If bare.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                ok = RunText(CStr(prms(0).Value), prms.GetRange(Math.Min(2, prms.Count), Math.Max(0, prms.Count - 2)), True)
            ElseIf bare.Equals("sp_primarykeys", StringComparison.OrdinalIgnoreCase) Then
                ok = PrimaryKeys(prms)
            Else
                ' other procedures: a PostgreSQL function of the same name, arguments by name
                Dim args As New List(Of String)
                For Each x In prms : args.Add("""" & x.ParameterName.ToLowerInvariant() & """ => @" & x.ParameterName) : Next
                Dim L = TSql.Tokenize(proc)
                ok = Exec("SELECT * FROM " & TSql.Translate(L, catalog).Sql & "(" & String.Join(", ", args) & ")", Nothing, prms, True)
            End If
        End If
        ' The return status reflects only success (0) or failure (-6), and no RETURNVALUE tokens
        ' are sent, so procedure return codes and output parameters never reach the client, unlike
        ' SQL Server.
        w.Write(CByte(&H79)) : w.Write(If(ok, 0, -6))                          ' RETURNSTATUS
        Done(&HFE, If(ok, 0, 2), 0, 0)
    End Sub

    ''' <summary>sp_primarykeys from PostgreSQL's catalog: TABLE_CAT, TABLE_SCHEM, TABLE_NAME, COLUMN_NAME, KEY_SEQ, PK_NAME.</summary>
    Private Function PrimaryKeys(prms As List(Of NpgsqlParameter)) As Boolean
        Dim arg = Function(nm As String) As String
                      Dim x = prms.Find(Function(q) q.ParameterName.Equals(nm, StringComparison.OrdinalIgnoreCase))
                      Return If(x Is Nothing OrElse x.Value Is DBNull.Value, "", CStr(x.Value))
                  End Function
        Dim cat As String = arg("table_catalog"), sch As String = arg("table_schema"), tbl As String = arg("table_name").Replace("[", "").Replace("]", "")
        If cat = "" Then cat = catalog
        If tbl.Contains(".") Then sch = tbl.Substring(0, tbl.LastIndexOf("."c)) : tbl = tbl.Substring(tbl.LastIndexOf("."c) + 1)
        If sch.Contains(".") Then sch = sch.Substring(sch.LastIndexOf("."c) + 1)
        If sch.Equals("dbo", StringComparison.OrdinalIgnoreCase) Then sch = TSql.DboSchema(cat)
        Dim sql As String = "SELECT CAST(@cat AS varchar) AS ""TABLE_CAT"", CAST(n.nspname AS varchar) AS ""TABLE_SCHEM"", CAST(c.relname AS varchar) AS ""TABLE_NAME"", " &
            "CAST(a.attname AS varchar) AS ""COLUMN_NAME"", CAST(k.i AS smallint) AS ""KEY_SEQ"", CAST(con.conname AS varchar) AS ""PK_NAME"" " &
            "FROM pg_constraint con JOIN pg_class c ON c.oid = con.conrelid JOIN pg_namespace n ON n.oid = c.relnamespace " &
            "CROSS JOIN LATERAL unnest(con.conkey) WITH ORDINALITY AS k(att, i) JOIN pg_attribute a ON a.attrelid = con.conrelid AND a.attnum = k.att " &
            "WHERE con.contype = 'p' AND c.relname = lower(@tbl) AND n.nspname = (SELECT n2.nspname FROM pg_class c2 JOIN pg_namespace n2 ON n2.oid = c2.relnamespace " &
            "WHERE c2.relname = lower(@tbl) AND (@sch = '' OR n2.nspname = lower(@sch)) ORDER BY n2.nspname = @dbo DESC, n2.nspname LIMIT 1) ORDER BY k.i"
        Dim res As New Data.DataTable
        Try
            Using cmd As New NpgsqlCommand(sql, pg)
                cmd.Parameters.AddWithValue("cat", cat) : cmd.Parameters.AddWithValue("tbl", tbl) : cmd.Parameters.AddWithValue("sch", sch)
                cmd.Parameters.AddWithValue("dbo", TSql.DboSchema(cat))
                Using r = cmd.ExecuteReader() : res.Load(r) : End Using
            End Using
        Catch ex As Exception
            SendError(ex, sql) : Return False
        End Try
        For Each row As Data.DataRow In res.Rows                                ' column names in the case the DDL wrote them
            row("COLUMN_NAME") = TSql.Restore(CStr(row("COLUMN_NAME")), Nothing)
        Next
        SendRows(res.CreateDataReader(), Nothing)
        Done(&HFF, &H10, &HC1, res.Rows.Count)
        Return True
    End Function

    ''' <summary>Reads one RPC parameter (name, status, TYPE_INFO, value) as an Npgsql parameter. Strings go as
    ''' "unknown" so PostgreSQL converts them where they are used, as SQL Server would.</summary>
    Private Function ReadParam(b As Byte(), ByRef p As Integer) As NpgsqlParameter
        Dim nl As Integer = b(p)
        ' The status byte is skipped, so output parameters are read as plain inputs.
        Dim name As String = Encoding.Unicode.GetString(b, p + 1, nl * 2).TrimStart("@"c) : p += 1 + nl * 2 + 1
        Dim t As Byte = b(p) : p += 1
        Dim ty As NpgsqlDbType = NpgsqlDbType.Unknown, v As Object = DBNull.Value, len As Integer
        Select Case t
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24                                 ' intN, bitN, floatN, moneyN, datetimeN, guid
                p += 1 : len = b(p) : p += 1
                v = Fixed(t, Take(b, p, len), ty)
            Case &H6A, &H6C                                                         ' decimal, numeric
                Dim scale As Integer = b(p + 2) : p += 3 : len = b(p) : p += 1
                ty = NpgsqlDbType.Numeric
                If len > 0 Then
                    Dim mag(15) As Byte
                    Array.Copy(b, p + 1, mag, 0, len - 1)
                    v = New Decimal(BitConverter.ToInt32(mag, 0), BitConverter.ToInt32(mag, 4), BitConverter.ToInt32(mag, 8), b(p) = 0, CByte(scale))
                    p += len
                End If
            Case &H28, &H2A                                                         ' date, datetime2
                Dim scale As Integer = If(t = &H28, 0, b(p)) : If t = &H2A Then p += 1
                len = b(p) : p += 1
                ty = If(t = &H28, NpgsqlDbType.Date, NpgsqlDbType.Timestamp)
                If len > 0 Then
                    Dim raw = Take(b, p, len), tl As Integer = len - 3, units As Long = 0
                    For k As Integer = tl - 1 To 0 Step -1 : units = units * 256 + raw(k) : Next
                    Dim days As Integer = raw(tl) Or (CInt(raw(tl + 1)) << 8) Or (CInt(raw(tl + 2)) << 16)
                    v = New DateTime(1, 1, 1).AddDays(days).AddTicks(CLng(units * Math.Pow(10, 7 - scale)))
                End If
            ' The 5-byte collation of char types is skipped; varchar values are always decoded
            ' with code page 1252 (or Latin-1), whereas SQL Server uses the collation's code page.
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD                                 ' (n)(var)char, (var)binary
                Dim maxLen As Integer = U16(b, p), bin As Boolean = (t = &HA5 OrElse t = &HAD) : p += If(bin, 2, 7)
                Dim raw As Byte() = Nothing
                If maxLen = &HFFFF Then                                             ' PLP: the max types
                    If BitConverter.ToUInt64(b, p) <> ULong.MaxValue Then
                        Dim ms As New MemoryStream : p += 8
                        Do
                            Dim chunk As Integer = BitConverter.ToInt32(b, p) : p += 4
                            If chunk = 0 Then Exit Do
                            ms.Write(b, p, chunk) : p += chunk
                        Loop
                        raw = ms.ToArray()
                    Else
                        p += 8
                    End If
                Else
                    len = U16(b, p) : p += 2
                    If len <> &HFFFF Then raw = Take(b, p, len)
                End If
                If bin Then ty = NpgsqlDbType.Bytea
                If raw IsNot Nothing Then v = If(bin, CObj(raw), If(t = &HE7 OrElse t = &HEF, Encoding.Unicode.GetString(raw), Ansi.GetString(raw)))
            ' Types not handled above, among them time, datetimeoffset, xml and table-valued
            ' parameters, are refused here, though SQL Server accepts them.
            Case Else
                Throw New NotSupportedException("type 0x" & t.ToString("X2") & " of @" & name)
        End Select
        Return New NpgsqlParameter(name, ty) With {.Value = v}
    End Function

    Private Shared Function Take(b As Byte(), ByRef p As Integer, n As Integer) As Byte()
        Dim r(n - 1) As Byte : Array.Copy(b, p, r, 0, n) : p += n : Return r
    End Function

    Private Shared ReadOnly Ansi As Encoding = GetAnsi()
    Private Shared Function GetAnsi() As Encoding
        Try
            Return Encoding.GetEncoding(1252)
        Catch
            Return Encoding.GetEncoding("iso-8859-1")
        End Try
    End Function

    ''' <summary>Value of a TDS intN/bitN/floatN/moneyN/datetimeN/guid (empty raw: NULL); sets the Npgsql type.</summary>
    Private Shared Function Fixed(t As Byte, raw As Byte(), ByRef ty As NpgsqlDbType) As Object
        Dim n As Integer = raw.Length
        Select Case t
            Case &H26
                ty = If(n = 8, NpgsqlDbType.Bigint, If(n = 4 OrElse n = 0, NpgsqlDbType.Integer, NpgsqlDbType.Smallint))
                If n = 0 Then Return DBNull.Value
                Return If(n = 1, CShort(raw(0)), If(n = 2, CObj(BitConverter.ToInt16(raw, 0)), If(n = 4, CObj(BitConverter.ToInt32(raw, 0)), CObj(BitConverter.ToInt64(raw, 0)))))
            Case &H68 : ty = NpgsqlDbType.Boolean : If n > 0 Then Return raw(0) <> 0
            Case &H6D
                ty = If(n = 4, NpgsqlDbType.Real, NpgsqlDbType.Double)
                If n > 0 Then Return If(n = 4, CObj(BitConverter.ToSingle(raw, 0)), CObj(BitConverter.ToDouble(raw, 0)))
            Case &H6E
                ty = NpgsqlDbType.Numeric
                If n = 4 Then Return BitConverter.ToInt32(raw, 0) / 10000D
                If n = 8 Then Return ((CLng(BitConverter.ToInt32(raw, 0)) << 32) Or BitConverter.ToUInt32(raw, 4)) / 10000D
            Case &H6F
                ty = NpgsqlDbType.Timestamp
                If n = 4 Then Return Base1900.AddDays(BitConverter.ToUInt16(raw, 0)).AddMinutes(BitConverter.ToUInt16(raw, 2))
                If n = 8 Then Return Base1900.AddDays(BitConverter.ToInt32(raw, 0)).AddTicks(CLng(Math.Round(BitConverter.ToUInt32(raw, 4) * (TimeSpan.TicksPerSecond / 300.0))))
            Case &H24 : ty = NpgsqlDbType.Uuid : If n > 0 Then Return New System.Guid(raw)
        End Select
        Return DBNull.Value
    End Function
#End Region

#Region " Transactions "
    Private Sub TransactionManager(b As Byte())
        Dim p As Integer = SkipHeaders(b), req As Integer = U16(b, p) : p += 2
        Try
            Select Case req
                ' The isolation level and transaction name in the request are not read, so the
                ' transaction does not get the level the client asked for, as it would on SQL
                ' Server.
                Case 5                                                              ' TM_BEGIN_XACT
                    If tx IsNot Nothing Then tx.Rollback()
                    tx = pg.BeginTransaction()
                    txId = Threading.Interlocked.Increment(txCounter)
                    EnvChange(8, BitConverter.GetBytes(txId), New Byte() {})
                Case 7, 8                                                           ' TM_COMMIT_XACT, TM_ROLLBACK_XACT
                    ' The flag asking to begin a new transaction after the commit or rollback is
                    ' not read, so none is started, unlike SQL Server.
                    Dim nl As Integer = b(p + 0), name As String = Encoding.Unicode.GetString(b, p + 1, nl * 2)
                    If req = 8 AndAlso name <> "" AndAlso tx IsNot Nothing Then
                        tx.Rollback(name)
                    Else
                        If tx IsNot Nothing Then
                            If req = 7 Then tx.Commit() Else tx.Rollback()
                        End If
                        tx = Nothing
                        EnvChange(CByte(If(req = 7, 9, 10)), New Byte() {}, BitConverter.GetBytes(txId))
                    End If
                Case 9                                                              ' TM_SAVE_XACT
                    Dim nl As Integer = b(p)
                    If tx IsNot Nothing Then tx.Save(Encoding.Unicode.GetString(b, p + 1, nl * 2))
                ' Distributed and promotable transaction requests end up here and are refused; SQL
                ' Server supports them.
                Case Else
                    ErrorToken(8016, 16, "Transaction request " & req & " is not supported.") : Done(&HFD, 2, 0, 0) : Return
            End Select
            Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            SendError(ex, "transaction request " & req) : Done(&HFD, 2, 0, 0)
        End Try
    End Sub
#End Region

End Class
