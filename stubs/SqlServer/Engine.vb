' Stand-in for SQL Server, which cannot be had on these machines.
' Runs translated statements on SQLite and writes their results as TDS tokens: COLMETADATA with the
' SQL Server types of the schema, ROW, DONE with the row count, ERROR where SQL Server would fail.
Imports System.Data
Imports System.Globalization
Imports System.Text
Imports Microsoft.Data.Sqlite

Namespace SqlServer

    Friend Enum ColType
        Bit
        TinyInt
        SmallInt
        Int
        BigInt
        Float
        DateTime
        NVarChar
        VarBinary
        Unknown
    End Enum

    Friend Class ResultColumn
        Public Name As String
        Public Type As ColType
        Public MaxChars As Integer      ' nvarchar(n); 0 = max
        Public Plp As Boolean
    End Class

    Friend Class Engine
        Public Shared ReadOnly Gate As New Object()
        Public Const ServerName As String = "SQLSTANDIN"

        Private ReadOnly _conn As SqliteConnection
        Private ReadOnly _cat As Catalog
        Public NoCount As Boolean

        Public Sub New(conn As SqliteConnection, cat As Catalog)
            _conn = conn
            _cat = cat
        End Sub

        Public Shared Function OpenConnection(path As String) As SqliteConnection
            Dim cs As New SqliteConnectionStringBuilder() With {.DataSource = path, .Pooling = False}
            Dim conn As New SqliteConnection(cs.ToString())
            conn.Open()
            Using cmd = conn.CreateCommand()
                cmd.CommandText = "PRAGMA busy_timeout = 10000; PRAGMA journal_mode = WAL;"
                cmd.ExecuteNonQuery()
            End Using
            Return conn
        End Function

        ''' <summary>Runs a batch. inProc: statements end with DONEINPROC (inside sp_executesql).
        ''' Returns False when an error stopped it.</summary>
        Public Function ExecuteBatch(sql As String, params As List(Of KeyValuePair(Of String, Object)), inProc As Boolean, w As TdsWriter) As Boolean
            Dim doneToken As Integer = If(inProc, &HFF, &HFD)
            Dim lastDone As Integer = -1
            Try
                Dim stmts As List(Of List(Of Tok)) = Translator.SplitStatements(Translator.Tokenize(sql))
                For Each stmtToks In stmts
                    lastDone = ExecuteStatement(stmtToks, params, w, doneToken)
                Next
            Catch ex As TSqlException
                ' Any failure ends the whole batch, whereas SQL Server goes on to the next
                ' statement after statement-level errors such as 2627 or 515; the severity is
                ' always 16, where SQL Server reports 102 at level 15 and 2627 at level 14.
                TdsTokens.Error(w, ex.Number, 16, ex.Message, ServerName)
                lastDone = w.Length
                TdsTokens.Done(w, doneToken, TdsTokens.DoneError Or TdsTokens.DoneMore, 0, 0)
                Finish(w, lastDone, inProc, True)
                Return False
            Catch ex As SqliteException
                TdsTokens.Error(w, ErrorNumber(ex), 16, SqliteMessage(ex), ServerName)
                lastDone = w.Length
                TdsTokens.Done(w, doneToken, TdsTokens.DoneError Or TdsTokens.DoneMore, 0, 0)
                Finish(w, lastDone, inProc, True)
                Return False
            Catch ex As Exception
                ' Microsoft.Data.Sqlite: "Must add values for the following parameters: ..." (an
                ' undeclared @variable), or anything else this stand-in cannot run.
                TdsTokens.Error(w, If(ex.Message.StartsWith("Must add values", StringComparison.Ordinal), 137, 50000), 16, ex.Message, ServerName)
                lastDone = w.Length
                TdsTokens.Done(w, doneToken, TdsTokens.DoneError Or TdsTokens.DoneMore, 0, 0)
                Finish(w, lastDone, inProc, True)
                Return False
            End Try
            If lastDone < 0 Then
                lastDone = w.Length
                TdsTokens.Done(w, doneToken, TdsTokens.DoneMore, 0, 0)
            End If
            Finish(w, lastDone, inProc, False)
            Return True
        End Function

        ''' <summary>In a plain batch the last DONE is the final one (no DONE_MORE).</summary>
        Private Sub Finish(w As TdsWriter, lastDone As Integer, inProc As Boolean, failed As Boolean)
            If inProc Then Return
            w.PatchClearBit(lastDone + 1, TdsTokens.DoneMore)
        End Sub

        ''' <summary>"SQLite Error 1: 'near "x": syntax error'." -> near "x": syntax error</summary>
        Private Shared Function SqliteMessage(ex As SqliteException) As String
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(ex.Message, "^SQLite Error -?\d+: '(.*)'\.?$", Text.RegularExpressions.RegexOptions.Singleline)
            Return If(m.Success, m.Groups(1).Value, ex.Message)
        End Function

        Private Shared Function ErrorNumber(ex As SqliteException) As Integer
            Dim m As String = ex.Message
            If m.Contains("syntax error") OrElse m.Contains("incomplete input") OrElse m.Contains("unrecognized token") Then Return 102
            If m.Contains("no such table") Then Return 208
            If m.Contains("no such column") Then Return 207
            If m.Contains("UNIQUE constraint") Then Return 2627
            If m.Contains("NOT NULL constraint") Then Return 515
            If m.Contains("already exists") Then Return 2714
            Return 50000
        End Function

        ''' <summary>Runs one statement, writes its tokens; returns the offset of its DONE token.</summary>
        Private Function ExecuteStatement(toks As List(Of Tok), params As List(Of KeyValuePair(Of String, Object)), w As TdsWriter, doneToken As Integer) As Integer
            Dim st As Statement = Translator.TranslateStatement(toks, _cat)
            Dim at As Integer
            Select Case st.Kind
                Case StmtKind.NoCountOn
                    NoCount = True
                Case StmtKind.NoCountOff
                    NoCount = False
            End Select
            If st.Kind <> StmtKind.Query Then
                at = w.Length
                TdsTokens.Done(w, doneToken, TdsTokens.DoneMore, 0, 0)
                Return at
            End If

            Using cmd = _conn.CreateCommand()
                cmd.CommandText = st.Sql
                If params IsNot Nothing Then
                    For Each p In params
                        cmd.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
                    Next
                End If
                Using reader = cmd.ExecuteReader()
                    If reader.FieldCount > 0 Then
                        Dim rows As Long = WriteResultSet(reader, w)
                        at = w.Length
                        TdsTokens.Done(w, doneToken, TdsTokens.DoneMore Or If(NoCount, 0, TdsTokens.DoneCount), TdsTokens.CmdSelect, rows)
                        Return at
                    End If
                    Dim affected As Integer = reader.RecordsAffected
                    Dim curCmd As Integer = 0
                    Select Case st.Verb
                        Case "INSERT" : curCmd = TdsTokens.CmdInsert
                        Case "UPDATE" : curCmd = TdsTokens.CmdUpdate
                        Case "DELETE" : curCmd = TdsTokens.CmdDelete
                    End Select
                    reader.Close()
                    If st.CreatedTable IsNot Nothing Then
                        For Each extra In st.After
                            Using c2 = _conn.CreateCommand()
                                c2.CommandText = extra
                                c2.ExecuteNonQuery()
                            End Using
                        Next
                        _cat.Remember(_conn, st.CreatedTable, st.CreatedTypes)
                    End If
                    If st.DroppedTable IsNot Nothing Then _cat.Forget(_conn, st.DroppedTable)
                    If st.IsDdl Then _cat.Reload(_conn)
                    at = w.Length
                    Dim counted As Boolean = curCmd <> 0 AndAlso Not NoCount
                    TdsTokens.Done(w, doneToken, TdsTokens.DoneMore Or If(counted, TdsTokens.DoneCount, 0), curCmd, If(counted, Math.Max(affected, 0), 0))
                    Return at
                End Using
            End Using
        End Function

        '------------------------------------------------------------------ result sets

        Private Function WriteResultSet(reader As SqliteDataReader, w As TdsWriter) As Long
            Dim n As Integer = reader.FieldCount
            Dim cols(n - 1) As ResultColumn
            Dim schema As DataTable = Nothing
            Try
                schema = reader.GetSchemaTable()
            Catch
            End Try
            For i = 0 To n - 1
                Dim c As New ResultColumn() With {.Name = reader.GetName(i), .Type = ColType.Unknown}
                Dim sqlType As String = Nothing
                If schema IsNot Nothing AndAlso i < schema.Rows.Count Then
                    Dim row As DataRow = schema.Rows(i)
                    Dim baseTable As String = TryCast(Nz(row, "BaseTableName"), String)
                    Dim baseColumn As String = TryCast(Nz(row, "BaseColumnName"), String)
                    sqlType = _cat.ColumnType(baseTable, baseColumn)
                    ' SQL Server leaves an expression without an alias unnamed: max(id) is column "".
                    If String.IsNullOrEmpty(baseColumn) AndAlso Not IsPlainName(c.Name) Then c.Name = ""
                End If
                ClassifyDeclared(sqlType, c)
                cols(i) = c
            Next

            Dim rows As New List(Of Object())()
            While reader.Read()
                Dim vals(n - 1) As Object
                For i = 0 To n - 1
                    vals(i) = reader.GetValue(i)
                Next
                rows.Add(vals)
            End While

            ' Columns without a declared type take theirs from the values; others may need widening.
            For i = 0 To n - 1
                Dim c As ResultColumn = cols(i)
                If c.Type = ColType.Unknown Then InferType(c, rows, i)
                If c.Type = ColType.Int OrElse c.Type = ColType.SmallInt OrElse c.Type = ColType.TinyInt Then
                    For Each r In rows
                        Dim l As Long
                        ' The reported type follows the data: an int column holding a value beyond
                        ' Int32, which SQLite allows, goes out as bigint, and an out-of-range
                        ' smallint or tinyint as int, while SQL Server always reports the declared
                        ' type.
                        If TryLong(r(i), l) AndAlso (l > Integer.MaxValue OrElse l < Integer.MinValue) Then c.Type = ColType.BigInt : Exit For
                        If c.Type <> ColType.Int AndAlso TryLong(r(i), l) AndAlso (l > Short.MaxValue OrElse l < Short.MinValue OrElse (c.Type = ColType.TinyInt AndAlso (l < 0 OrElse l > 255))) Then c.Type = ColType.Int
                    Next
                End If
                If c.Type = ColType.NVarChar AndAlso Not c.Plp Then
                    For Each r In rows
                        ' Likewise an nvarchar(n) column with a longer value, e.g. 60 characters
                        ' under nvarchar(50), is sent as nvarchar(max).
                        If Not IsDBNull(r(i)) AndAlso AsString(r(i)).Length > c.MaxChars Then c.Plp = True : Exit For
                    Next
                End If
            Next

            ' COLMETADATA
            w.U8(&H81)
            w.U16(n)
            For Each c In cols
                w.U32(0UI)          ' user type
                ' Every column is reported as nullable, whatever its definition, unlike SQL
                ' Server, which flags NOT NULL columns as such.
                w.U16(&H1)          ' nullable
                Select Case c.Type
                    Case ColType.Bit : w.U8(&H68) : w.U8(1)
                    Case ColType.TinyInt : w.U8(&H26) : w.U8(1)
                    Case ColType.SmallInt : w.U8(&H26) : w.U8(2)
                    Case ColType.Int : w.U8(&H26) : w.U8(4)
                    Case ColType.BigInt : w.U8(&H26) : w.U8(8)
                    Case ColType.Float : w.U8(&H6D) : w.U8(8)
                    Case ColType.DateTime : w.U8(&H6F) : w.U8(8)
                    ' Every binary column, binary(n), timestamp and rowversion included, is
                    ' described as varbinary(max) and sent in PLP chunks, where SQL Server keeps
                    ' the declared type and length.
                    Case ColType.VarBinary : w.U8(&HA5) : w.U16(&HFFFF)
                    Case Else
                        ' Every character type, varchar, char, text and xml included, goes out as
                        ' nvarchar (UTF-16), so the client never sees the varchar or xml metadata
                        ' SQL Server would send.
                        w.U8(&HE7)
                        w.U16(If(c.Plp, &HFFFF, c.MaxChars * 2))
                        w.Bytes(TdsTokens.DefaultCollation)
                End Select
                w.BVarChar(c.Name)
            Next

            ' ROWs
            For Each r In rows
                w.U8(&HD1)
                For i = 0 To n - 1
                    WriteValue(w, cols(i), r(i))
                Next
            Next
            Return rows.Count
        End Function

        Private Shared Function IsPlainName(name As String) As Boolean
            If String.IsNullOrEmpty(name) OrElse Char.IsDigit(name(0)) Then Return False
            Return name.All(Function(ch) Char.IsLetterOrDigit(ch) OrElse ch = "_"c OrElse ch = "-"c OrElse ch = "#"c OrElse ch = "$"c)
        End Function

        Private Shared Function Nz(row As DataRow, column As String) As Object
            If Not row.Table.Columns.Contains(column) Then Return Nothing
            Dim v As Object = row(column)
            Return If(IsDBNull(v), Nothing, v)
        End Function

        Private Shared Sub ClassifyDeclared(sqlType As String, c As ResultColumn)
            c.Type = ColType.Unknown
            If String.IsNullOrEmpty(sqlType) Then Return
            Dim t As String = sqlType.ToLowerInvariant().Trim()
            Dim arg As String = ""
            Dim p As Integer = t.IndexOf("("c)
            If p >= 0 Then
                arg = t.Substring(p + 1).TrimEnd(")"c).Trim()
                t = t.Substring(0, p).Trim()
            End If
            Select Case t
                Case "bit" : c.Type = ColType.Bit
                Case "tinyint" : c.Type = ColType.TinyInt
                Case "smallint" : c.Type = ColType.SmallInt
                Case "int", "integer" : c.Type = ColType.Int
                Case "bigint" : c.Type = ColType.BigInt
                ' decimal, numeric, money and smallmoney come back as float, so a client reads
                ' Double rather than Decimal and may see binary rounding, e.g. 0.1 is not held
                ' exactly.
                Case "float", "real", "decimal", "numeric", "money", "smallmoney", "double" : c.Type = ColType.Float
                ' date, smalldatetime and datetime2 all go out as datetime in 1/300-second steps,
                ' so datetime2's finer fractions are lost.
                Case "datetime", "smalldatetime", "datetime2", "date" : c.Type = ColType.DateTime
                Case "varbinary", "binary", "image", "blob", "timestamp", "rowversion" : c.Type = ColType.VarBinary
                Case "nvarchar", "nchar", "varchar", "char", "ntext", "text", "sysname", "uniqueidentifier", "xml"
                    c.Type = ColType.NVarChar
                    Dim len As Integer
                    ' A length above 4000, or max, becomes nvarchar(max); SQL Server keeps e.g.
                    ' varchar(8000) as a sized type.
                    If Integer.TryParse(arg, len) AndAlso len > 0 AndAlso len <= 4000 Then
                        c.MaxChars = len
                    Else
                        c.Plp = True
                    End If
                    ' A uniqueidentifier comes back as a 36-character string, so the client reads
                    ' String, not Guid as from SQL Server.
                    If t = "uniqueidentifier" Then c.Plp = False : c.MaxChars = 36
                    If t = "sysname" Then c.Plp = False : c.MaxChars = 128
            End Select
        End Sub

        Private Shared Sub InferType(c As ResultColumn, rows As List(Of Object()), i As Integer)
            Dim anyText As Boolean = False, anyBlob As Boolean = False, anyReal As Boolean = False, anyBig As Boolean = False
            For Each r In rows
                Dim v As Object = r(i)
                If TypeOf v Is String Then
                    anyText = True
                ElseIf TypeOf v Is Byte() Then
                    anyBlob = True
                ElseIf TypeOf v Is Double Then
                    anyReal = True
                ElseIf TypeOf v Is Long Then
                    Dim l As Long = CLng(v)
                    If l > Integer.MaxValue OrElse l < Integer.MinValue Then anyBig = True
                End If
            Next
            If anyText Then
                c.Type = ColType.NVarChar : c.Plp = True
            ElseIf anyBlob Then
                c.Type = ColType.VarBinary
            ElseIf anyReal Then
                c.Type = ColType.Float
            ElseIf anyBig Then
                c.Type = ColType.BigInt
            Else
                c.Type = ColType.Int        ' integers, and NULL only (max(id) of an empty table)
            End If
        End Sub

        Private Shared Function TryLong(v As Object, ByRef l As Long) As Boolean
            If TypeOf v Is Long Then l = CLng(v) : Return True
            If TypeOf v Is Double Then
                Dim d As Double = CDbl(v)
                If Double.IsNaN(d) OrElse Double.IsInfinity(d) OrElse Math.Abs(d) > 9.2E+18 Then Return False
                l = CLng(Math.Truncate(d)) : Return True
            End If
            If TypeOf v Is String Then
                Dim s As String = CStr(v).Trim()
                If Long.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, l) Then Return True
                Dim d As Double
                If Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) AndAlso Math.Abs(d) < 9.2E+18 Then l = CLng(Math.Truncate(d)) : Return True
                If s.Equals("true", StringComparison.OrdinalIgnoreCase) Then l = 1 : Return True
                If s.Equals("false", StringComparison.OrdinalIgnoreCase) Then l = 0 : Return True
            End If
            Return False
        End Function

        Private Shared Function AsString(v As Object) As String
            If TypeOf v Is String Then Return CStr(v)
            If TypeOf v Is Double Then Return CDbl(v).ToString("R", CultureInfo.InvariantCulture)
            If TypeOf v Is Long Then Return CLng(v).ToString(CultureInfo.InvariantCulture)
            If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

        Private Shared Sub WriteValue(w As TdsWriter, c As ResultColumn, v As Object)
            Dim isNull As Boolean = v Is Nothing OrElse IsDBNull(v)
            Dim l As Long
            Select Case c.Type
                Case ColType.Bit, ColType.TinyInt, ColType.SmallInt, ColType.Int, ColType.BigInt
                    If isNull OrElse Not TryLong(v, l) Then w.U8(0) : Return
                    Select Case c.Type
                        Case ColType.Bit : w.U8(1) : w.U8(If(l <> 0, 1, 0))
                        Case ColType.TinyInt : w.U8(1) : w.U8(CInt(l))
                        Case ColType.SmallInt : w.U8(2) : w.U16(CInt(l))
                        Case ColType.Int : w.U8(4) : w.I32(CInt(l))
                        Case Else : w.U8(8) : w.I64(l)
                    End Select
                Case ColType.Float
                    Dim d As Double
                    If isNull Then w.U8(0) : Return
                    If TypeOf v Is Double Then
                        d = CDbl(v)
                    ElseIf TypeOf v Is Long Then
                        d = CLng(v)
                    ElseIf Not Double.TryParse(AsString(v), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
                        w.U8(0) : Return
                    End If
                    w.U8(8) : w.Bytes(BitConverter.GetBytes(d))
                Case ColType.DateTime
                    Dim dt As Date
                    If isNull OrElse Not Date.TryParse(AsString(v), CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then w.U8(0) : Return
                    Dim baseDate As New Date(1900, 1, 1)
                    Dim days As Integer = CInt(Math.Floor((dt.Date - baseDate).TotalDays))
                    Dim ticks300 As Long = CLng(Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3))
                    ' A time that rounds past 25919999 ticks, e.g. 23:59:59.999, is held at
                    ' 23:59:59.997 of the same day, where SQL Server's datetime rounds it to
                    ' midnight of the next day.
                    w.U8(8) : w.I32(days) : w.U32(CUInt(Math.Min(ticks300, 25919999L)))
                Case ColType.VarBinary
                    If isNull Then w.U64(ULong.MaxValue) : Return
                    Dim b As Byte() = If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.UTF8.GetBytes(AsString(v)))
                    WritePlp(w, b)
                Case Else
                    If c.Plp Then
                        If isNull Then w.U64(ULong.MaxValue) : Return
                        WritePlp(w, Encoding.Unicode.GetBytes(AsString(v)))
                    Else
                        If isNull Then w.U16(&HFFFF) : Return
                        Dim b As Byte() = Encoding.Unicode.GetBytes(AsString(v))
                        w.U16(b.Length) : w.Bytes(b)
                    End If
            End Select
        End Sub

        Private Shared Sub WritePlp(w As TdsWriter, b As Byte())
            w.U64(CULng(b.Length))
            If b.Length > 0 Then
                w.U32(CUInt(b.Length))
                w.Bytes(b)
            End If
            w.U32(0UI)
        End Sub

    End Class

End Namespace
