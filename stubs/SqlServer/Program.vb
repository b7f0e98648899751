' Stand-in for SQL Server, which cannot be had on these machines.
' Usage: dotnet SqlServer.dll <port> <sqlite database file> <schema script>
' Listens on 127.0.0.1:<port> and speaks TDS 7.4 to System.Data.SqlClient; the data lives in the
' SQLite file. When that file does not exist yet, it is created by running the schema script
' (T-SQL; batches separated by lines holding only GO).
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace SqlServer

    Module Program

        Function Main(args As String()) As Integer
            If args.Length < 2 Then
                Console.Error.WriteLine("usage: SqlServer <port> <sqlite database file> [<schema script>]")
                Return 2
            End If
            Dim port As Integer = Integer.Parse(args(0), Globalization.CultureInfo.InvariantCulture)
            Dim dbPath As String = Path.GetFullPath(args(1))
            Dim schemaPath As String = If(args.Length > 2, Path.GetFullPath(args(2)), Nothing)
            Dim cat As New Catalog()

            Dim isNew As Boolean = Not File.Exists(dbPath)
            Try
                Using conn = Engine.OpenConnection(dbPath)
                    Catalog.EnsureMetaTable(conn)
                    cat.Reload(conn)
                    If isNew AndAlso schemaPath IsNot Nothing Then RunScript(conn, cat, schemaPath)
                End Using
            Catch ex As Exception
                Console.Error.WriteLine("SqlServer stand-in: cannot create the database: " & ex.Message)
                If isNew Then
                    Microsoft.Data.Sqlite.SqliteConnection.ClearAllPools()
                    For Each f In {dbPath, dbPath & "-wal", dbPath & "-shm"}
                        If File.Exists(f) Then File.Delete(f)
                    Next
                End If
                Return 1
            End Try

            Dim listener As New TcpListener(IPAddress.Loopback, port)
            listener.Start()
            Console.WriteLine("SqlServer stand-in listening on 127.0.0.1:" & port & ", data in " & dbPath)
            Console.Out.Flush()
            Do
                Dim client As TcpClient = listener.AcceptTcpClient()
                client.NoDelay = True
                Dim session As New Session(client, dbPath, cat)
                Dim th As New Thread(AddressOf session.Run) With {.IsBackground = True}
                th.Start()
            Loop
        End Function

        ''' <summary>Runs the schema script batch by batch; any error stops it.</summary>
        Private Sub RunScript(conn As Microsoft.Data.Sqlite.SqliteConnection, cat As Catalog, scriptPath As String)
            Dim eng As New Engine(conn, cat)
            Dim batch As New StringBuilder()
            Dim lineNo As Integer = 0, batchStart As Integer = 1
            Dim lines As String() = File.ReadAllLines(scriptPath)
            For idx = 0 To lines.Length
                Dim isEnd As Boolean = idx = lines.Length
                ' A line counts as a batch separator only when it holds GO alone, in any letter
                ' case. sqlcmd also accepts a repeat count after GO, such as "GO 2", but here such
                ' a line is added to the batch as ordinary script text.
                If isEnd OrElse lines(idx).Trim().Equals("GO", StringComparison.OrdinalIgnoreCase) Then
                    If batch.ToString().Trim() <> "" Then
                        Dim w As New TdsWriter()
                        Dim err As String = Nothing
                        Try
                            If Not eng.ExecuteBatch(batch.ToString(), Nothing, False, w) Then err = "see above"
                        Catch ex As Exception
                            err = ex.Message
                        End Try
                        If err IsNot Nothing Then
                            Throw New InvalidDataException("schema script " & scriptPath & ", batch at line " & batchStart & " failed: " & ErrorText(w.ToArray()) & vbLf & batch.ToString())
                        End If
                    End If
                    batch.Clear()
                    batchStart = idx + 2
                Else
                    batch.AppendLine(lines(idx))
                End If
            Next
        End Sub

        ''' <summary>The message of the first ERROR token in a token stream.</summary>
        Private Function ErrorText(tokens As Byte()) As String
            Dim i As Integer = Array.IndexOf(tokens, CByte(&HAA))
            While i >= 0 AndAlso i + 11 < tokens.Length
                Dim cch As Integer = BitConverter.ToUInt16(tokens, i + 9)
                If i + 11 + cch * 2 <= tokens.Length Then Return Encoding.Unicode.GetString(tokens, i + 11, cch * 2)
                i = Array.IndexOf(tokens, CByte(&HAA), i + 1)
            End While
            Return "(no message)"
        End Function

    End Module

End Namespace
