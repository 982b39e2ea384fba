' Stand-in for SQL Server, which can't be had here: listens on 127.0.0.1 (SQL_PORT, default 14330),
' speaks the part of TDS 7.4 that Mono's SqlClient uses (pre-login, login, SQL batches, RPC
' sp_executesql, transaction requests) and hands each statement to the SQLite file RENROLIO_DB, which
' is made from the T-SQL script given as the first argument when it is missing.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Module Program
    Private dbPath As String

    Sub Main(args As String())
        dbPath = If(Environment.GetEnvironmentVariable("RENROLIO_DB"), "RENROLIO.db")
        If Not File.Exists(dbPath) Then
            Using con = Open()
                For Each batch In Regex.Split(File.ReadAllText(args(0)), "^\s*GO\s*$", RegexOptions.Multiline)
                    If batch.Trim() <> "" Then
                        Using cmd As New SqliteCommand(ToSqlite(batch), con)
                            cmd.ExecuteNonQuery()
                        End Using
                    End If
                Next
            End Using
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(If(Environment.GetEnvironmentVariable("SQL_PORT"), "14330")))
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim session As New TdsSession(client.GetStream(), Open())
            Dim worker As New Threading.Thread(Sub()
                                                   Try
                                                       session.Run()
                                                   Catch ex As Exception
                                                       Console.Error.WriteLine("SQL Server stand-in: " & ex.Message)
                                                   Finally
                                                       client.Close()
                                                   End Try
                                               End Sub) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    Private Function Open() As SqliteConnection
        Dim con As New SqliteConnection("Data Source=" & dbPath & ";Default Timeout=30")
        con.Open()
        Return con
    End Function

    ''' <summary>The T-SQL seen from the project, its schema script and EF6's SQL Server provider, in SQLite's dialect.</summary>
    Function ToSqlite(sql As String) As String
        sql = Regex.Replace(sql, "\[dbo\]\.|\bdbo\.", "")
        sql = Regex.Replace(sql, "\bN'", "'")
        sql = Regex.Replace(sql, "\bint\s+IDENTITY\s*\(\s*1\s*,\s*1\s*\)(\s+NOT\s+NULL)?\s+PRIMARY\s+KEY", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "^(\s*)INSERT\s+\[", "$1INSERT INTO [", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        sql = Regex.Replace(sql, "@@ROWCOUNT", "changes()", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "scope_identity\(\)", "last_insert_rowid()", RegexOptions.IgnoreCase)
        ' EF ends an INSERT with the SELECT of its new key, on the next line and without a semicolon.
        sql = Regex.Replace(sql, "\)(\s*\r?\n)(SELECT\s)", ");$1$2", RegexOptions.IgnoreCase)
        Dim top = Regex.Match(sql, "^\s*SELECT\s+TOP\s*\(\s*(\d+)\s*\)", RegexOptions.IgnoreCase)
        If top.Success Then sql = "SELECT " & sql.Substring(top.Length) & " LIMIT " & top.Groups(1).Value
        Return sql
    End Function
End Module
