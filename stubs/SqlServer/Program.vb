' Stand-in for SQL Server (the TDS listener) that hands statements to PostgreSQL.
' This file: the entry point. Two modes:
'   mono SqlServer.exe [port [pgHost [pgPort [pgDatabase]]]]      serve TDS (default 1433 -> 127.0.0.1:5432/sqlserver)
'   mono SqlServer.exe load <server> <catalog> <user> <password> <file.sql>...
'                                                                run each GO-separated batch through System.Data.SqlClient
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading


Public Module Program

    Public Function Main(args As String()) As Integer
        If args.Length > 0 AndAlso args(0) = "load" Then Return Load(args)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 1433)
        If args.Length > 1 Then Session.PgHost = args(1)
        If args.Length > 2 Then Session.PgPort = CInt(args(2))
        If args.Length > 3 Then Session.PgDatabase = args(3)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.Error.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port & " -> PostgreSQL " &
                                Session.PgHost & ":" & Session.PgPort & "/" & Session.PgDatabase)
        Do
            Dim c As TcpClient = listener.AcceptTcpClient()
            c.NoDelay = True
            Dim s As New Session(c)
            Dim th As New Thread(AddressOf s.Run) With {.IsBackground = True}
            th.Start()
        Loop
    End Function

    ''' <summary>Loader: runs T-SQL scripts batch by batch (split on GO lines) through a real SqlClient.</summary>
    Private Function Load(args As String()) As Integer
        If args.Length < 6 Then
            Console.Error.WriteLine("usage: SqlServer.exe load <server> <catalog> <user> <password> <file.sql>...")
            Return 2
        End If
        Dim csb As New SqlConnectionStringBuilder With {.DataSource = args(1), .InitialCatalog = args(2), .UserID = args(3),
                                                        .Password = args(4), .Pooling = False}
        Using cn As New SqlConnection(csb.ConnectionString)
            cn.Open()
            For Each f In args.Skip(5)
                Dim batches = Regex.Split(File.ReadAllText(f), "^[ \t]*GO[ \t]*(?:--[^\r\n]*)?\r?$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                For i As Integer = 0 To batches.Length - 1
                    If batches(i).Trim() = "" Then Continue For
                    Try
                        Using cmd As New SqlCommand(batches(i), cn) With {.CommandTimeout = 0}
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As SqlException
                        Console.Error.WriteLine(f & ": batch " & (i + 1) & ": " & ex.Message)
                        Return 1
                    End Try
                Next
                Console.Error.WriteLine("loaded " & f & " into " & args(2) & " (" & batches.Length & " batches)")
            Next
        End Using
        Return 0
    End Function

End Module
