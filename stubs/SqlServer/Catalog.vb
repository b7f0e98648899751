' Stand-in for SQL Server, which cannot be had on these machines.
' What SQLite does not keep of the SQL Server schema: each column's SQL Server type (int for an
' IDENTITY column that SQLite must call INTEGER, nvarchar(max), bit, ...). The types are kept in the
' table __sqlserver_columns of the SQLite file and read back, with SQLite's own declared types
' for columns not listed there.
Imports Microsoft.Data.Sqlite

Namespace SqlServer

    Friend Class Catalog
        Public Const MetaTable As String = "__sqlserver_columns"

        Private ReadOnly _lock As New Object()
        Private _tables As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
        ''' <summary>
        ''' Holds column names without their tables, so IsBitColumn calls a column bit whenever any
        ''' table has a bit column of that name, where SQL Server judges each table's column alone.
        ''' </summary>
        Private _bitColumns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _schemas As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"dbo"}

        Public Shared Sub EnsureMetaTable(conn As SqliteConnection)
            Using cmd = conn.CreateCommand()
                cmd.CommandText = "CREATE TABLE IF NOT EXISTS """ & MetaTable & """ (tbl TEXT NOT NULL COLLATE NOCASE, col TEXT NOT NULL COLLATE NOCASE, type TEXT NOT NULL, PRIMARY KEY (tbl, col))"
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Reload(conn As SqliteConnection)
            Dim tables As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
            Dim names As New List(Of String)()
            Using cmd = conn.CreateCommand()
                cmd.CommandText = "SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite\_%' ESCAPE '\' AND name <> '" & MetaTable & "'"
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        names.Add(r.GetString(0))
                    End While
                End Using
            End Using
            For Each name In names
                Dim cols As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Using cmd = conn.CreateCommand()
                    cmd.CommandText = "SELECT name, type FROM pragma_table_info(@t)"
                    cmd.Parameters.AddWithValue("@t", name)
                    Using r = cmd.ExecuteReader()
                        While r.Read()
                            cols(r.GetString(0)) = r.GetString(1).ToLowerInvariant()
                        End While
                    End Using
                End Using
                tables(name) = cols
            Next
            Using cmd = conn.CreateCommand()
                cmd.CommandText = "SELECT tbl, col, type FROM """ & MetaTable & """"
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        Dim cols As Dictionary(Of String, String) = Nothing
                        If tables.TryGetValue(r.GetString(0), cols) AndAlso cols.ContainsKey(r.GetString(1)) Then
                            cols(r.GetString(1)) = r.GetString(2)
                        End If
                    End While
                End Using
            End Using
            Dim bits As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each tbl In tables.Values
                For Each kv In tbl
                    If kv.Value = "bit" Then bits.Add(kv.Key)
                Next
            Next
            SyncLock _lock
                _tables = tables
                _bitColumns = bits
                For Each name In names
                    Dim dot As Integer = name.IndexOf("."c)
                    If dot > 0 Then _schemas.Add(name.Substring(0, dot))
                Next
            End SyncLock
        End Sub

        Public Sub Remember(conn As SqliteConnection, table As String, types As List(Of KeyValuePair(Of String, String)))
            Using cmd = conn.CreateCommand()
                cmd.CommandText = "DELETE FROM """ & MetaTable & """ WHERE tbl = @t"
                cmd.Parameters.AddWithValue("@t", table)
                cmd.ExecuteNonQuery()
            End Using
            For Each kv In types
                Using cmd = conn.CreateCommand()
                    cmd.CommandText = "INSERT OR REPLACE INTO """ & MetaTable & """ (tbl, col, type) VALUES (@t, @c, @y)"
                    cmd.Parameters.AddWithValue("@t", table)
                    cmd.Parameters.AddWithValue("@c", kv.Key)
                    cmd.Parameters.AddWithValue("@y", kv.Value)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Sub

        Public Sub Forget(conn As SqliteConnection, table As String)
            Using cmd = conn.CreateCommand()
                cmd.CommandText = "DELETE FROM """ & MetaTable & """ WHERE tbl = @t"
                cmd.Parameters.AddWithValue("@t", table)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub AddSchema(name As String)
            SyncLock _lock
                _schemas.Add(name)
            End SyncLock
        End Sub

        Public Function IsSchema(name As String) As Boolean
            SyncLock _lock
                Return _schemas.Contains(name)
            End SyncLock
        End Function

        Public Function IsTable(name As String) As Boolean
            SyncLock _lock
                Return _tables.ContainsKey(name)
            End SyncLock
        End Function

        Public Function IsBitColumn(name As String) As Boolean
            SyncLock _lock
                Return _bitColumns.Contains(name)
            End SyncLock
        End Function

        ''' <summary>The SQL Server type of a table column, or Nothing.</summary>
        Public Function ColumnType(table As String, column As String) As String
            If String.IsNullOrEmpty(table) OrElse String.IsNullOrEmpty(column) Then Return Nothing
            SyncLock _lock
                Dim cols As Dictionary(Of String, String) = Nothing
                Dim t As String = Nothing
                If _tables.TryGetValue(table, cols) AndAlso cols.TryGetValue(column, t) Then Return t
            End SyncLock
            Return Nothing
        End Function
    End Class

End Namespace
