' Stand-in for SQL Server (the TDS listener) that hands statements to PostgreSQL.
' This file: the small T-SQL -> PostgreSQL translator. It knows only the forms the project's SQL
' and schema scripts use (see the list in Translate); everything else goes to PostgreSQL as is.
Imports System.Collections.Generic
Imports System.Text


''' <summary>One token. K: w word, q [quoted] identifier, s string, n number, p @param, v @@var, o operator.</summary>
Public Class Tok
    Public K As Char, T As String, Orig As String
    Public Sub New(k As Char, t As String, Optional orig As String = Nothing)
        Me.K = k : Me.T = t : Me.Orig = If(orig, t)
    End Sub
    ''' <summary>Upper-case word (empty for other kinds): for keyword tests.</summary>
    Public ReadOnly Property U As String
        Get
            Return If(K = "w"c, T.ToUpperInvariant(), "")
        End Get
    End Property
    ''' <summary>Upper-case name, words and [quoted] identifiers alike: for type and schema names.</summary>
    Public ReadOnly Property N As String
        Get
            Return If(K = "w"c OrElse K = "q"c, Orig.ToUpperInvariant(), "")
        End Get
    End Property
End Class

''' <summary>What a translated statement asks for.</summary>
Public Enum Act
    Sql
    Noop
    Use
    BeginTx
    CommitTx
    RollbackTx
    NoCount
    IdentityOff
End Enum

Public Class Stmt
    Public Kind As Act = Act.Sql, Sql As String = "", Arg As String = "", Flag As Boolean
    Public Names As New Dictionary(Of String, String)
End Class

Public Module TSql

    ''' <summary>PostgreSQL schema that holds the dbo tables of a catalog: Dalrimex -> dalrimex_dbo.</summary>
    Public Function DboSchema(catalog As String) As String
        Return If(String.IsNullOrEmpty(catalog), "master", catalog).ToLowerInvariant() & "_dbo"
    End Function

    ''' <summary>Catalogs known to the server (those whose dbo schema exists): only they start three-part names.</summary>
    Public ReadOnly Catalogs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    ' Original spelling of the names seen in CREATE/ALTER statements (PostgreSQL folds them to lower case).
    Private ReadOnly DdlNames As New Dictionary(Of String, String)

    ''' <summary>Gives a result column back the case the query or the DDL wrote it in.</summary>
    Public Function Restore(name As String, own As Dictionary(Of String, String)) As String
        If name = "?column?" Then Return ""
        Dim r As String = Nothing
        If own IsNot Nothing AndAlso own.TryGetValue(name, r) Then Return r
        SyncLock DdlNames
            If DdlNames.TryGetValue(name, r) Then Return r
        End SyncLock
        Return name
    End Function

    Public Function Tokenize(s As String) As List(Of Tok)
        Dim L As New List(Of Tok), i As Integer = 0, n As Integer = s.Length
        While i < n
            Dim c As Char = s(i), nx As Char = If(i + 1 < n, s(i + 1), ChrW(0))
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso nx = "-"c Then
                While i < n AndAlso s(i) <> vbLf : i += 1 : End While
            ElseIf c = "/"c AndAlso nx = "*"c Then
                Dim e As Integer = s.IndexOf("*/", i + 2)
                i = If(e < 0, n, e + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso nx = "'"c) Then
                Dim j As Integer = If(c = "'"c, i + 1, i + 2)
                Do While j < n
                    If s(j) = "'"c Then
                        If j + 1 < n AndAlso s(j + 1) = "'"c Then j += 2 Else Exit Do
                    Else
                        j += 1
                    End If
                Loop
                Dim st As Integer = If(c = "'"c, i, i + 1)   ' N'..' -> '..'
                L.Add(New Tok("s"c, s.Substring(st, Math.Min(j + 1, n) - st)))
                i = j + 1
            ElseIf c = "["c OrElse c = """"c Then
                Dim close As Char = If(c = "["c, "]"c, """"c), j As Integer = i + 1, sb As New StringBuilder
                While j < n
                    If s(j) = close Then
                        If j + 1 < n AndAlso s(j + 1) = close Then sb.Append(close) : j += 2 : Continue While
                        Exit While
                    End If
                    sb.Append(s(j)) : j += 1
                End While
                L.Add(New Tok("q"c, "", sb.ToString())) : i = j + 1
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso Char.IsDigit(nx)) Then
                Dim j As Integer = i
                While j < n AndAlso (Char.IsDigit(s(j)) OrElse s(j) = "."c OrElse
                      ((s(j) = "e"c OrElse s(j) = "E"c) AndAlso j + 1 < n AndAlso (Char.IsDigit(s(j + 1)) OrElse s(j + 1) = "-"c OrElse s(j + 1) = "+"c)) OrElse
                      ((s(j) = "-"c OrElse s(j) = "+"c) AndAlso (s(j - 1) = "e"c OrElse s(j - 1) = "E"c)))
                    j += 1
                End While
                L.Add(New Tok("n"c, s.Substring(i, j - i))) : i = j
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c Then
                Dim j As Integer = i + 1
                While j < n AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c OrElse s(j) = "@"c OrElse s(j) = "#"c OrElse s(j) = "$"c)
                    j += 1
                End While
                Dim w As String = s.Substring(i, j - i)
                L.Add(New Tok(If(w.StartsWith("@@"), "v"c, If(w.StartsWith("@"), "p"c, "w"c)), w)) : i = j
            Else
                Dim two As String = If(i + 1 < n, s.Substring(i, 2), "")
                If two = "<>" OrElse two = "!=" OrElse two = ">=" OrElse two = "<=" OrElse two = "::" OrElse two = "||" Then
                    L.Add(New Tok("o"c, two)) : i += 2
                Else
                    L.Add(New Tok("o"c, c.ToString())) : i += 1
                End If
            End If
        End While
        Return L
    End Function

    Private ReadOnly Starters As New HashSet(Of String)(Split("SELECT INSERT UPDATE DELETE CREATE ALTER DROP SET DECLARE USE PRINT EXEC EXECUTE TRUNCATE GRANT BEGIN COMMIT ROLLBACK GO", " "))

    ''' <summary>Cuts a batch into statements, at ';' or where a new statement starts (T-SQL needs no ';').</summary>
    Public Function SplitStatements(toks As List(Of Tok)) As List(Of List(Of Tok))
        Dim res As New List(Of List(Of Tok)), cur As New List(Of Tok), depth As Integer = 0
        For k As Integer = 0 To toks.Count - 1
            Dim t = toks(k)
            If t.K = "o"c AndAlso t.T = ";" AndAlso depth = 0 Then
                If cur.Count > 0 Then res.Add(cur) : cur = New List(Of Tok)
                Continue For
            End If
            Dim nx As String = If(k + 1 < toks.Count, toks(k + 1).U, "")
            If depth = 0 AndAlso cur.Count > 0 AndAlso Starters.Contains(t.U) AndAlso Not Continues(cur, t.U, nx) Then
                res.Add(cur) : cur = New List(Of Tok)
            End If
            If t.T = "(" Then depth += 1
            If t.T = ")" Then depth -= 1
            cur.Add(t)
        Next
        If cur.Count > 0 Then res.Add(cur)
        Return res
    End Function

    Private ReadOnly Objects As New HashSet(Of String)(Split("TABLE VIEW SCHEMA PROCEDURE PROC FUNCTION INDEX UNIQUE CLUSTERED NONCLUSTERED TRIGGER DATABASE TYPE OR SEQUENCE USER ROLE LOGIN", " "))

    Private Function Continues(cur As List(Of Tok), w As String, nx As String) As Boolean
        Dim first As String = cur(0).U, prev As String = If(cur(cur.Count - 1).K = "w"c, cur(cur.Count - 1).U, cur(cur.Count - 1).T)
        If prev = "UNION" OrElse prev = "ALL" OrElse prev = "EXCEPT" OrElse prev = "INTERSECT" OrElse prev = "(" Then Return True
        If (w = "DELETE" OrElse w = "UPDATE") AndAlso prev = "ON" Then Return True        ' ON DELETE CASCADE
        If w = "SET" AndAlso (prev = "DELETE" OrElse prev = "UPDATE") Then Return True  ' ON DELETE SET NULL
        If first = "BEGIN" OrElse first = "COMMIT" OrElse first = "ROLLBACK" Then Return False
        If w = "CREATE" OrElse w = "ALTER" OrElse w = "DROP" Then Return Not Objects.Contains(nx)   ' ALTER COLUMN, DROP CONSTRAINT
        Dim depth As Integer = 0, seenSel As Boolean = False, seenSet As Boolean = False
        For Each t In cur
            If t.T = "(" Then depth += 1
            If t.T = ")" Then depth -= 1
            If depth = 0 AndAlso (t.U = "SELECT" OrElse t.U = "VALUES") Then seenSel = True
            If depth = 0 AndAlso t.U = "SET" Then seenSet = True
        Next
        If w = "SELECT" Then Return (first = "INSERT" OrElse first = "CREATE" OrElse first = "ALTER") AndAlso Not seenSel
        If w = "SET" Then Return first = "UPDATE" AndAlso Not seenSet
        Return False
    End Function

    Private Function Match(L As List(Of Tok), open As Integer) As Integer
        Dim d As Integer = 0
        For i As Integer = open To L.Count - 1
            If L(i).T = "(" Then d += 1
            If L(i).T = ")" Then d -= 1 : If d = 0 Then Return i
        Next
        Return L.Count - 1
    End Function

    Private Function Words(ParamArray ws() As String) As List(Of Tok)
        Dim r As New List(Of Tok)
        For Each x In ws : r.Add(New Tok(If(Char.IsLetter(x(0)) OrElse x(0) = "_"c, "w"c, "o"c), x)) : Next
        Return r
    End Function

    ''' <summary>
    ''' Translates one statement. Supported T-SQL forms:
    ''' [names] and "names"; N'..'; catalog.schema.table and catalog..table; dbo.x; @params;
    ''' select items written alias=expr; TOP n / TOP (n); getdate(), ISNULL, LEN, NEWID(),
    ''' SCOPE_IDENTITY(), @@IDENTITY; COUNT (returned as int); OUTPUT INSERTED.x / DELETED.x;
    ''' string + (an operator made by setup.sql); CAST(x AS t-sql type);
    ''' DDL: CREATE TABLE with T-SQL types and IDENTITY(s,i), CLUSTERED, ON [PRIMARY], WITH (index options),
    ''' ASC/DESC in keys, ALTER TABLE .. WITH CHECK/NOCHECK ADD, ALTER TABLE .. ADD col type,
    ''' CREATE SCHEMA x [AUTHORIZATION y], CREATE [OR ALTER] VIEW / ALTER VIEW;
    ''' SET NOCOUNT, SET IDENTITY_INSERT, other SET options (ignored); USE; PRINT (ignored);
    ''' BEGIN TRAN[SACTION], COMMIT, ROLLBACK.
    ''' </summary>
    Public Function Translate(L As List(Of Tok), catalog As String) As Stmt
        Dim st As New Stmt
        For Each t In L
            If (t.K = "w"c OrElse t.K = "q"c) AndAlso Not st.Names.ContainsKey(t.Orig.ToLowerInvariant()) Then st.Names(t.Orig.ToLowerInvariant()) = t.Orig
        Next
        Dim f As String = L(0).U, s2 As String = If(L.Count > 1, L(1).U, "")
        Select Case f
            ' PRINT returns nothing here, unlike SQL Server, which sends the text to the client as
            ' an informational message.
            Case "GO", "PRINT" : st.Kind = Act.Noop : Return st
            Case "USE" : st.Kind = Act.Use : st.Arg = If(L.Count > 1, L(1).Orig, "") : Return st
            Case "BEGIN"
                If s2 = "TRAN" OrElse s2 = "TRANSACTION" Then st.Kind = Act.BeginTx : Return st
            Case "COMMIT" : st.Kind = Act.CommitTx : Return st
            Case "ROLLBACK" : st.Kind = Act.RollbackTx : Return st
            Case "SET"
                ' SET options other than NOCOUNT and IDENTITY_INSERT are accepted and ignored
                ' here, whereas SQL Server applies them to the session.
                st.Kind = Act.Noop
                If s2 = "NOCOUNT" Then st.Kind = Act.NoCount : st.Flag = (L(L.Count - 1).U = "ON")
                If s2 = "IDENTITY_INSERT" AndAlso L(L.Count - 1).U = "OFF" Then
                    st.Kind = Act.IdentityOff : Dim nm = L.GetRange(2, L.Count - 3) : MapNames(nm, catalog) : st.Arg = Emit(nm)
                End If
                If L.Count > 1 AndAlso L(1).K = "w"c Then Return st
                st.Kind = Act.Sql
            Case "ALTER"
                For i As Integer = 2 To L.Count - 2
                    ' ALTER TABLE .. CHECK/NOCHECK CONSTRAINT becomes a no-op here, so constraints
                    ' are never switched on or off as they are in SQL Server.
                    If (L(i).U = "CHECK" OrElse L(i).U = "NOCHECK") AndAlso L(i + 1).U = "CONSTRAINT" AndAlso L(i - 1).U <> "WITH" Then st.Kind = Act.Noop : Return st
                Next
        End Select
        Dim ddl As Boolean = (f = "CREATE" OrElse f = "ALTER")
        If ddl Then
            SyncLock DdlNames
                For Each t In L
                    If ((t.K = "w"c AndAlso t.T <> t.T.ToUpperInvariant()) OrElse t.K = "q"c) AndAlso t.Orig <> t.Orig.ToLowerInvariant() Then
                        If Not DdlNames.ContainsKey(t.Orig.ToLowerInvariant()) Then DdlNames(t.Orig.ToLowerInvariant()) = t.Orig
                    End If
                Next
            End SyncLock
        End If
        MapNames(L, catalog)
        Functions(L)
        If ddl Then DdlForms(L)
        Casts(L)
        For i As Integer = L.Count - 1 To 0 Step -1
            If L(i).U = "SELECT" Then SelectList(L, i)
        Next
        If f = "INSERT" OrElse f = "UPDATE" OrElse f = "DELETE" Then Output(L)
        st.Sql = Emit(L)
        Return st
    End Function

    ''' <summary>catalog.schema.name, catalog..name and dbo.name -> PostgreSQL schema.name.</summary>
    Private Sub MapNames(L As List(Of Tok), catalog As String)
        Dim i As Integer = 0
        While i < L.Count
            Dim a = L(i)
            Dim isCat As Boolean
            SyncLock Catalogs
                isCat = Catalogs.Contains(a.Orig)
            End SyncLock
            If isCat AndAlso i + 3 < L.Count AndAlso L(i + 1).T = "." Then
                If L(i + 2).T = "." AndAlso (L(i + 3).K = "w"c OrElse L(i + 3).K = "q"c) Then          ' cat..name
                    L.RemoveRange(i, 3) : L.InsertRange(i, {New Tok("w"c, DboSchema(a.Orig)), New Tok("o"c, ".")}) : i += 2 : Continue While
                End If
                If (L(i + 2).K = "w"c OrElse L(i + 2).K = "q"c) AndAlso i + 4 < L.Count AndAlso L(i + 3).T = "." AndAlso (L(i + 4).K = "w"c OrElse L(i + 4).K = "q"c) Then
                    Dim sch As String = If(L(i + 2).N = "DBO", DboSchema(a.Orig), L(i + 2).Orig.ToLowerInvariant())
                    L.RemoveRange(i, 3) : L.Insert(i, New Tok("q"c, "", sch)) : i += 3 : Continue While
                End If
            End If
            If a.N = "DBO" AndAlso i + 1 < L.Count AndAlso L(i + 1).T = "." AndAlso (i = 0 OrElse L(i - 1).T <> ".") Then
                L(i) = New Tok("w"c, DboSchema(catalog))
            End If
            i += 1
        End While
    End Sub

    Private Sub Functions(L As List(Of Tok))
        Dim i As Integer = 0
        While i < L.Count
            Dim u As String = L(i).U, call_ As Boolean = i + 1 < L.Count AndAlso L(i + 1).T = "("
            Dim empty As Boolean = call_ AndAlso i + 2 < L.Count AndAlso L(i + 2).T = ")"
            If L(i).K = "v"c AndAlso L(i).T.ToUpperInvariant() = "@@IDENTITY" Then
                ' lastval() gives the value most recently drawn from any sequence in the session,
                ' so this can differ from SQL Server's @@IDENTITY when a non-identity sequence was
                ' used afterwards.
                L.RemoveAt(i) : L.InsertRange(i, Words("CAST", "(", "lastval", "(", ")", "AS", "numeric", "(", "38", ",", "0", ")", ")"))
            ElseIf empty AndAlso u = "SCOPE_IDENTITY" Then
                ' Unlike SQL Server's SCOPE_IDENTITY, lastval() is not limited to the current
                ' scope, so a value generated by a trigger or nested call can be returned instead.
                L.RemoveRange(i, 3) : L.InsertRange(i, Words("CAST", "(", "lastval", "(", ")", "AS", "numeric", "(", "38", ",", "0", ")", ")"))
            ElseIf empty AndAlso (u = "GETDATE" OrElse u = "SYSDATETIME") Then
                L.RemoveRange(i, 3) : L.InsertRange(i, Words("CAST", "(", "statement_timestamp", "(", ")", "AS", "timestamp", ")"))
            ElseIf empty AndAlso u = "NEWID" Then
                L(i) = New Tok("w"c, "gen_random_uuid")
            ElseIf call_ AndAlso u = "ISNULL" Then
                ' coalesce chooses its result type from all arguments, while SQL Server's ISNULL
                ' takes the type of the first one, so results can differ in type or length.
                L(i) = New Tok("w"c, "coalesce")
            ElseIf call_ AndAlso u = "LEN" Then
                ' SQL Server's LEN ignores trailing spaces; PostgreSQL's length counts them on
                ' text and varchar values, so 'ab  ' gives 4 here and 2 in SQL Server.
                L(i) = New Tok("w"c, "length")
            ElseIf call_ AndAlso u = "COUNT_BIG" Then
                L(i) = New Tok("w"c, "count")
            ElseIf call_ AndAlso u = "COUNT" AndAlso Not (i > 1 AndAlso L(i - 1).T = "(" AndAlso L(i - 2).U = "CAST") Then
                Dim e As Integer = Match(L, i + 1)             ' T-SQL COUNT is an int, PostgreSQL's a bigint
                L.InsertRange(e + 1, Words("AS", "int", ")")) : L.InsertRange(i, Words("CAST", "("))
                i += 2
            End If
            i += 1
        End While
    End Sub

    ''' <summary>Replaces the T-SQL type at L(i) (with its arguments) by its PostgreSQL twin.</summary>
    Private Sub MapType(L As List(Of Tok), i As Integer)
        If i >= L.Count OrElse (L(i).K <> "w"c AndAlso L(i).K <> "q"c) Then Return
        Dim ty As String = L(i).N, hasArg As Boolean = i + 1 < L.Count AndAlso L(i + 1).T = "("
        Dim argEnd As Integer = If(hasArg, Match(L, i + 1), i)
        Dim isMax As Boolean = hasArg AndAlso argEnd = i + 3 AndAlso L(i + 2).N = "MAX"
        Dim rep As String = Nothing, keepArg As Boolean = True
        Select Case ty
            Case "BIT" : rep = "boolean"
            Case "TINYINT" : rep = "smallint"
            Case "NVARCHAR", "VARCHAR" : rep = If(isMax, "text", "varchar") : keepArg = Not isMax
            Case "NCHAR", "CHAR" : rep = "char"
            Case "NTEXT", "TEXT", "XML" : rep = "text"
            ' A datetime precision argument is dropped and the column becomes timestamp with
            ' microsecond precision, unlike SQL Server's datetime, which rounds to about 1/300
            ' second.
            Case "DATETIME", "SMALLDATETIME", "DATETIME2" : rep = "timestamp" : keepArg = False
            Case "DATETIMEOFFSET" : rep = "timestamptz" : keepArg = False
            Case "MONEY", "SMALLMONEY" : rep = "numeric(19,4)"
            Case "UNIQUEIDENTIFIER" : rep = "uuid"
            Case "IMAGE", "VARBINARY", "BINARY" : rep = "bytea" : keepArg = False
            Case "SYSNAME" : rep = "varchar(128)"
            ' The FLOAT(n) argument is dropped and the result is always float8, whereas SQL Server
            ' makes FLOAT(1) through FLOAT(24) a 4-byte real.
            Case "FLOAT" : rep = "float8" : keepArg = False
            Case "INT", "INTEGER", "BIGINT", "SMALLINT", "DECIMAL", "NUMERIC", "REAL", "DATE", "TIME"
                rep = ty.ToLowerInvariant() : keepArg = ty <> "TIME"
            Case Else : Return
        End Select
        If hasArg AndAlso Not keepArg Then L.RemoveRange(i + 1, argEnd - i)
        L(i) = New Tok("w"c, rep)
    End Sub

    Private Sub Casts(L As List(Of Tok))
        For i As Integer = 0 To L.Count - 2
            If L(i).U = "CAST" AndAlso L(i + 1).T = "(" Then
                Dim e As Integer = Match(L, i + 1), d As Integer = 0, asAt As Integer = -1
                For j As Integer = i + 1 To e
                    If L(j).T = "(" Then d += 1
                    If L(j).T = ")" Then d -= 1
                    If d = 1 AndAlso L(j).U = "AS" Then asAt = j
                Next
                If asAt > 0 Then MapType(L, asAt + 1)
            End If
        Next
    End Sub

    Private ReadOnly IndexOptions As New HashSet(Of String)(Split("PAD_INDEX STATISTICS_NORECOMPUTE IGNORE_DUP_KEY ALLOW_ROW_LOCKS ALLOW_PAGE_LOCKS FILLFACTOR OPTIMIZE_FOR_SEQUENTIAL_KEY DATA_COMPRESSION SORT_IN_TEMPDB ONLINE DROP_EXISTING", " "))
    Private ReadOnly NotColumn As New HashSet(Of String)(Split("CONSTRAINT PRIMARY FOREIGN UNIQUE CHECK INDEX", " "))

    Private Sub DdlForms(L As List(Of Tok))
        Dim s2 As String = If(L.Count > 1, L(1).U, ""), s3 As String = If(L.Count > 2, L(2).U, "")
        If L(0).U = "CREATE" AndAlso s2 = "SCHEMA" Then                       ' CREATE SCHEMA x [AUTHORIZATION y]
            ' The AUTHORIZATION owner is discarded, and IF NOT EXISTS means an existing schema
            ' gives no error, unlike SQL Server, which fails on a duplicate schema.
            Dim nm = L(2) : L.Clear() : L.AddRange(Words("CREATE", "SCHEMA", "IF", "NOT", "EXISTS")) : L.Add(nm) : Return
        End If
        If L(0).U = "CREATE" AndAlso s2 = "OR" AndAlso s3 = "ALTER" Then L(2) = New Tok("w"c, "REPLACE")
        ' ALTER VIEW becomes CREATE OR REPLACE, so it also creates a view that does not exist,
        ' whereas SQL Server's ALTER VIEW fails in that case.
        If L(0).U = "ALTER" AndAlso s2 = "VIEW" Then L.RemoveAt(0) : L.InsertRange(0, Words("CREATE", "OR", "REPLACE"))
        Dim tableDdl As Boolean = (s2 = "TABLE")
        Dim i As Integer = 0
        While i < L.Count
            Dim u As String = L(i).U
            ' Dropping ASC/DESC from table keys means a DESC primary key or unique key gets the
            ' default ascending index order, unlike in SQL Server.
            If u = "CLUSTERED" OrElse u = "NONCLUSTERED" OrElse (tableDdl AndAlso (u = "ASC" OrElse u = "DESC")) Then
                L.RemoveAt(i) : Continue While
            End If
            ' Filegroup placement (ON [PRIMARY], TEXTIMAGE_ON) and the WITH index options below
            ' are removed without effect, so fill factor, compression and similar settings are not
            ' applied as SQL Server would apply them.
            If u = "ON" AndAlso i + 1 < L.Count AndAlso L(i + 1).N = "PRIMARY" AndAlso (i + 2 >= L.Count OrElse L(i + 2).U <> "KEY") Then
                L.RemoveRange(i, 2) : Continue While
            End If
            If u = "TEXTIMAGE_ON" AndAlso i + 1 < L.Count Then L.RemoveRange(i, 2) : Continue While
            If u = "WITH" AndAlso i + 1 < L.Count AndAlso (L(i + 1).U = "CHECK" OrElse L(i + 1).U = "NOCHECK") Then L.RemoveRange(i, 2) : Continue While
            If u = "WITH" AndAlso i + 2 < L.Count AndAlso L(i + 1).T = "(" AndAlso IndexOptions.Contains(L(i + 2).U) Then
                L.RemoveRange(i, Match(L, i + 1) - i + 1) : Continue While
            End If
            If u = "IDENTITY" Then
                ' GENERATED BY DEFAULT accepts explicit values in the identity column at any time,
                ' whereas SQL Server rejects them unless IDENTITY_INSERT is ON for the table.
                Dim rep = Words("GENERATED", "BY", "DEFAULT", "AS", "IDENTITY")
                If i + 1 < L.Count AndAlso L(i + 1).T = "(" Then
                    Dim e As Integer = Match(L, i + 1), args = L.GetRange(i + 2, e - i - 2)
                    Dim comma As Integer = args.FindIndex(Function(t) t.T = ",")
                    If comma > 0 Then
                        rep.AddRange(Words("(", "START", "WITH")) : rep.AddRange(args.GetRange(0, comma))
                        rep.AddRange(Words("INCREMENT", "BY")) : rep.AddRange(args.GetRange(comma + 1, args.Count - comma - 1)) : rep.Add(New Tok("o"c, ")"))
                    End If
                    L.RemoveRange(i, e - i + 1)
                Else
                    L.RemoveAt(i)
                End If
                L.InsertRange(i, rep) : i += rep.Count : Continue While
            End If
            i += 1
        End While
        If tableDdl AndAlso L(0).U = "CREATE" Then                            ' column types of CREATE TABLE
            Dim p As Integer = L.FindIndex(Function(t) t.T = "(")
            If p < 0 Then Return
            Dim d As Integer = 0, start As Boolean = True, j As Integer = p + 1
            While j < L.Count
                If L(j).T = "(" Then d += 1
                If L(j).T = ")" Then d -= 1 : If d < 0 Then Exit While
                If d = 0 AndAlso L(j).T = "," Then start = True : j += 1 : Continue While
                If d = 0 AndAlso start Then
                    start = False
                    If Not NotColumn.Contains(L(j).U) Then MapType(L, j + 1)
                End If
                j += 1
            End While
        ElseIf tableDdl Then                                                   ' ALTER TABLE t ADD col type
            For j As Integer = 3 To L.Count - 3
                If L(j).U = "ADD" AndAlso Not NotColumn.Contains(L(j + 1).U) AndAlso L(j + 1).U <> "DEFAULT" Then MapType(L, j + 2) : Exit For
            Next
        End If
    End Sub

    Private ReadOnly ListEnd As New HashSet(Of String)(Split("FROM WHERE GROUP ORDER HAVING UNION EXCEPT INTERSECT INTO", " "))

    ''' <summary>In the SELECT at L(s): alias=expr items and TOP n.</summary>
    Private Sub SelectList(L As List(Of Tok), s As Integer)
        Dim i As Integer = s + 1
        If i < L.Count AndAlso (L(i).U = "DISTINCT" OrElse L(i).U = "ALL") Then i += 1
        Dim limit As List(Of Tok) = Nothing
        If i < L.Count AndAlso L(i).U = "TOP" Then
            Dim e As Integer = If(L(i + 1).T = "(", Match(L, i + 1), i + 1)
            limit = L.GetRange(i + 1, e - i)
            Dim k As Integer = e + 1
            ' With TOP n PERCENT the limit is discarded and every row is returned, whereas SQL
            ' Server returns that percentage of the rows.
            If k < L.Count AndAlso L(k).U = "PERCENT" Then k += 1 : limit = Nothing
            ' WITH TIES is dropped, so rows tied with the last one are not added as SQL Server
            ' would add them; only n rows come back.
            If k + 1 < L.Count AndAlso L(k).U = "WITH" AndAlso L(k + 1).U = "TIES" Then k += 2
            L.RemoveRange(i, k - i)
        End If
        ' items at depth 0 relative to this SELECT, up to the end of the list
        Dim d As Integer = 0, itemStart As Integer = i, j As Integer = i
        Dim items As New List(Of Integer())
        While j <= L.Count
            Dim atEnd As Boolean = (j = L.Count)
            If Not atEnd Then
                If L(j).T = "(" Then d += 1
                If L(j).T = ")" Then d -= 1
            End If
            If atEnd OrElse d < 0 OrElse (d = 0 AndAlso (L(j).T = "," OrElse ListEnd.Contains(L(j).U))) Then
                items.Add({itemStart, j})
                If atEnd OrElse d < 0 OrElse L(j).T <> "," Then Exit While
                itemStart = j + 1
            End If
            j += 1
        End While
        For k As Integer = items.Count - 1 To 0 Step -1                      ' alias=expr -> expr AS alias
            Dim a As Integer = items(k)(0), b As Integer = items(k)(1)
            If b - a >= 3 AndAlso (L(a).K = "w"c OrElse L(a).K = "q"c) AndAlso L(a + 1).T = "=" Then
                Dim al = L(a) : L.Insert(b, New Tok("w"c, "AS")) : L.Insert(b + 1, al) : L.RemoveRange(a, 2)
            ElseIf b > a AndAlso Not Named(L, a, b) Then                         ' unnamed expression: no name, as in T-SQL
                L.Insert(b, New Tok("w"c, "AS")) : L.Insert(b + 1, New Tok("q"c, "", "?column?"))
            End If
        Next
        If limit IsNot Nothing Then                                          ' TOP n -> LIMIT n at the end of this query
            d = 0 : j = s
            While j < L.Count
                If L(j).T = "(" Then d += 1
                If L(j).T = ")" Then d -= 1 : If d < 0 Then Exit While
                j += 1
            End While
            L.InsertRange(j, limit) : L.Insert(j, New Tok("w"c, "LIMIT"))
        End If
    End Sub

    ''' <summary>True when the select item L(a..b-1) has a name: a column (a.b, *) or an alias.</summary>
    Private Function Named(L As List(Of Tok), a As Integer, b As Integer) As Boolean
        Dim plain As Boolean = True, d As Integer = 0
        For q As Integer = a To b - 1
            If (q - a) Mod 2 = 0 Then
                If Not (L(q).K = "w"c OrElse L(q).K = "q"c OrElse L(q).T = "*") Then plain = False
            ElseIf L(q).T <> "." Then
                plain = False
            End If
            If L(q).T = "(" Then d += 1
            If L(q).T = ")" Then d -= 1
            If d = 0 AndAlso L(q).U = "AS" Then Return True
        Next
        If plain Then Return True
        Dim last = L(b - 1), prev = L(b - 2)
        Return (last.K = "w"c OrElse last.K = "q"c) AndAlso last.U <> "END" AndAlso prev.T <> "." AndAlso
               (prev.K = "w"c OrElse prev.K = "q"c OrElse prev.K = "s"c OrElse prev.K = "n"c OrElse prev.T = ")")
    End Function

    ''' <summary>OUTPUT INSERTED.x, DELETED.y -> RETURNING x, y at the end.</summary>
    Private Sub Output(L As List(Of Tok))
        Dim d As Integer = 0, o As Integer = -1
        For i As Integer = 0 To L.Count - 1
            If L(i).T = "(" Then d += 1
            If L(i).T = ")" Then d -= 1
            If d = 0 AndAlso L(i).U = "OUTPUT" Then o = i : Exit For
        Next
        If o < 0 Then Return
        Dim e As Integer = o + 1
        d = 0
        While e < L.Count
            If L(e).T = "(" Then d += 1
            If L(e).T = ")" Then d -= 1
            If d = 0 AndAlso (L(e).U = "VALUES" OrElse L(e).U = "SELECT" OrElse L(e).U = "WHERE" OrElse L(e).U = "FROM" OrElse L(e).U = "DEFAULT") Then Exit While
            e += 1
        End While
        Dim cols = L.GetRange(o + 1, e - o - 1)
        L.RemoveRange(o, e - o)
        Dim k As Integer = 0
        While k + 1 < cols.Count
            If (cols(k).U = "INSERTED" OrElse cols(k).U = "DELETED") AndAlso cols(k + 1).T = "." Then cols.RemoveRange(k, 2) Else k += 1
        End While
        L.Add(New Tok("w"c, "RETURNING")) : L.AddRange(cols)
    End Sub

    ''' <summary>Writes tokens back as PostgreSQL text; [names] become "lower-case names" (same as unquoted ones).</summary>
    Public Function Emit(L As List(Of Tok)) As String
        Dim sb As New StringBuilder, prev As Tok = Nothing
        For Each t In L
            ' Bracketed names are lower-cased and quoted, so a name that differs only in case maps
            ' onto the same PostgreSQL object; Restore gives the result columns back their written
            ' case.
            Dim x As String = If(t.K = "q"c, """" & t.Orig.ToLowerInvariant().Replace("""", """""") & """", t.T)
            If prev IsNot Nothing AndAlso Not (prev.T = "." OrElse prev.T = "(" OrElse t.T = "." OrElse t.T = "," OrElse t.T = ")" OrElse
                                               (t.T = "(" AndAlso prev.K = "w"c)) Then sb.Append(" "c)
            sb.Append(x) : prev = t
        Next
        Return sb.ToString()
    End Function

End Module
