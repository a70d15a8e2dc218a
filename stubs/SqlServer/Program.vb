' Stand-in for Microsoft SQL Server, which does not run here. This console program listens on 127.0.0.1 and speaks
' the server side of TDS 7.4 to Mono's System.Data.SqlClient (PRELOGIN, LOGIN7, SQL batches, RPC sp_executesql and
' stored procedures by name, transaction-manager requests). Every client connection gets its own PostgreSQL
' connection (Npgsql); each T-SQL batch is parsed with ScriptDom and rewritten into SQL that PostgreSQL runs, and the
' results go back with SQL Server's types. On start, when the PostgreSQL database is missing, it creates it, adds the
' T-SQL compatibility functions and runs the site's schema and seed files (T-SQL, batches split by GO lines).
' Usage: SqlServer [settings.json]   (default: settings.json beside the program)
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.Json
Imports System.Text.RegularExpressions
Imports Npgsql

Public Class Settings
    Public Property ListenAddress As String = "127.0.0.1"
    Public Property Port As Integer = 14330
    Public Property Login As String
    Public Property Password As String
    Public Property PostgreSql As String
    Public Property Database As String
    Public Property SchemaFile As String
    Public Property SeedFile As String

    Public Function PgConnection(db As String) As String
        Dim b As New NpgsqlConnectionStringBuilder(PostgreSql) With {.Database = db, .IncludeErrorDetail = True}
        Return b.ConnectionString
    End Function
End Class

Module Program
    Function Main(args As String()) As Integer
        Dim path = If(args.Length > 0, args(0), IO.Path.Combine(AppContext.BaseDirectory, "settings.json"))
        Dim settings = JsonSerializer.Deserialize(Of Settings)(File.ReadAllText(path))
        Dim root = FindRepositoryRoot(IO.Path.GetDirectoryName(IO.Path.GetFullPath(path)))
        Types.ConnString = settings.PgConnection(settings.Database)
        Try
            Prepare(settings, root)
        Catch ex As Exception
            Console.Error.WriteLine("cannot prepare the PostgreSQL database: " & ex.Message)
            Return 1
        End Try

        Dim listener As New TcpListener(IPAddress.Parse(settings.ListenAddress), settings.Port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on " & settings.ListenAddress & ":" & settings.Port & " (PostgreSQL database " & settings.Database & ")")
        Do
            Dim client = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim t As New Threading.Thread(Sub()
                                              Using client
                                                  Call New Session(settings, client.GetStream()).Run()
                                              End Using
                                          End Sub)
            t.IsBackground = True
            t.Start()
        Loop
    End Function

    ''' <summary>The repository root: the first folder upwards that holds src/ (schema and seed paths are relative to it).</summary>
    Private Function FindRepositoryRoot(start As String) As String
        Dim d = New DirectoryInfo(start)
        While d IsNot Nothing
            If Directory.Exists(IO.Path.Combine(d.FullName, "src")) AndAlso Directory.Exists(IO.Path.Combine(d.FullName, "stubs")) Then Return d.FullName
            d = d.Parent
        End While
        Return Directory.GetCurrentDirectory()
    End Function

    ''' <summary>Creates the database when it is missing: compatibility objects, then the schema, then the seed.</summary>
    Private Sub Prepare(settings As Settings, root As String)
        Dim created = False
        Using c As New NpgsqlConnection(settings.PgConnection("postgres"))
            For attempt = 1 To 30
                Try
                    c.Open()
                    Exit For
                Catch ex As Exception When attempt < 30
                    Threading.Thread.Sleep(1000)
                End Try
            Next
            Using cmd As New NpgsqlCommand("SELECT 1 FROM pg_database WHERE datname = $1", c)
                cmd.Parameters.Add(New NpgsqlParameter() With {.Value = settings.Database})
                If cmd.ExecuteScalar() Is Nothing Then
                    Using cr As New NpgsqlCommand("CREATE DATABASE " & QuoteName(settings.Database) & " ENCODING 'UTF8' TEMPLATE template0", c)
                        cr.ExecuteNonQuery()
                    End Using
                    created = True
                    Console.WriteLine("created PostgreSQL database " & settings.Database)
                End If
            End Using
        End Using
        Using pg As New NpgsqlConnection(settings.PgConnection(settings.Database))
            pg.Open()
            Dim version As Object = Nothing
            Using cmd As New NpgsqlCommand("SELECT tsql_compat_version()", pg)
                Try
                    version = cmd.ExecuteScalar()
                Catch ex As PostgresException
                End Try
            End Using
            If version Is Nothing Then
                For Each s In Compat.Statements
                    Using cmd As New NpgsqlCommand(s, pg)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End If
            If created Then
                RunFile(settings, pg, IO.Path.Combine(root, settings.SchemaFile))
                RunFile(settings, pg, IO.Path.Combine(root, settings.SeedFile))
            End If
        End Using
        Types.Invalidate()
    End Sub

    ''' <summary>Runs a T-SQL file batch by batch (split at lines holding only GO) through the same rewriting path
    ''' as client batches; logs each batch that fails with its text.</summary>
    Private Sub RunFile(settings As Settings, pg As NpgsqlConnection, file As String)
        If Not IO.File.Exists(file) Then
            Console.Error.WriteLine("missing file: " & file)
            Return
        End If
        Dim batches = Regex.Split(IO.File.ReadAllText(file), "^\s*GO\s*;?\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
        Dim s = Session.ForScript(settings, pg)
        Dim failed = 0
        For Each b In batches
            If b.Trim() = "" Then Continue For
            s.ExecuteBatch(b, New Dictionary(Of String, Object))
            If s.LastError IsNot Nothing Then
                failed += 1
                Console.Error.WriteLine("FAILED batch of " & IO.Path.GetFileName(file) & ": " & s.LastError & Environment.NewLine & b.Trim() & Environment.NewLine & "----")
            End If
        Next
        Console.WriteLine("ran " & IO.Path.GetFileName(file) & ": " & batches.Count(Function(x) x.Trim() <> "") & " batches, " & failed & " failed")
    End Sub
End Module
