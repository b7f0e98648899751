' Stand-in for SQL Server, which cannot be had on these machines.
' One client connection: PRELOGIN, LOGIN7 (any login and database accepted), SQL batches, RPC
' (sp_executesql with parameters, sp_reset_connection), attention. Mono's connection pool marks a
' reused connection with the RESETCONNECTION status bit: there is no session state to reset.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports Microsoft.Data.Sqlite

Namespace SqlServer

    ''' <summary>
    ''' Serves one client until it disconnects. Each request message is read whole and answered with
    ''' tokens collected in a TdsWriter, which go back as one tabular-result message split into
    ''' packets of the negotiated size. Each session opens its own SQLite connection, and batches
    ''' and RPCs run under Engine.Gate. RpcReader turns RPC parameter values into plain .NET values
    ''' for SQLite, so SQL Server's own column types are not kept.
    ''' </summary>
    Friend Class Session
        Private ReadOnly _client As TcpClient
        Private ReadOnly _dbPath As String
        Private ReadOnly _cat As Catalog
        Private _packetSize As Integer = 4096

        Public Sub New(client As TcpClient, dbPath As String, cat As Catalog)
            _client = client
            _dbPath = dbPath
            _cat = cat
        End Sub

        Public Sub Run()
            Dim conn As SqliteConnection = Nothing
            Try
                conn = Engine.OpenConnection(_dbPath)
                Dim eng As New Engine(conn, _cat)
                Dim s As NetworkStream = _client.GetStream()
                Do
                    Dim type As Byte, status As Byte
                    Dim msg As Byte() = TdsPacket.ReadMessage(s, type, status)
                    If msg Is Nothing Then Exit Do
                    Dim w As New TdsWriter()
                    Select Case type
                        Case TdsPacket.PreLogin
                            WritePreLoginResponse(w)
                        Case TdsPacket.Login7
                            HandleLogin(msg, w)
                        Case TdsPacket.SqlBatch
                            Dim sql As String = Encoding.Unicode.GetString(msg, SkipAllHeaders(msg), msg.Length - SkipAllHeaders(msg))
                            Log("batch: " & sql)
                            SyncLock Engine.Gate
                                eng.ExecuteBatch(sql, Nothing, False, w)
                            End SyncLock
                        Case TdsPacket.Rpc
                            SyncLock Engine.Gate
                                HandleRpc(msg, eng, w)
                            End SyncLock
                        Case TdsPacket.Attention
                            ' A batch finishes before the next message is read, so an attention
                            ' has nothing left to cancel here; it gets only its acknowledging
                            ' DONE.
                            TdsTokens.Done(w, &HFD, TdsTokens.DoneAttn, 0, 0)
                        Case Else
                            TdsTokens.Error(w, 50000, 16, "Request type " & type & " is not supported by this server.", Engine.ServerName)
                            TdsTokens.Done(w, &HFD, TdsTokens.DoneError, 0, 0)
                    End Select
                    TdsPacket.WriteMessage(s, TdsPacket.TabularResult, w.ToArray(), _packetSize)
                Loop
            Catch ex As IOException
                ' client went away
            Catch ex As Exception
                Console.Error.WriteLine("SqlServer stand-in: connection failed: " & ex.ToString())
            Finally
                If conn IsNot Nothing Then conn.Dispose()
                _client.Close()
            End Try
        End Sub

        Private Shared ReadOnly Verbose As Boolean = Environment.GetEnvironmentVariable("SQLSTANDIN_LOG") = "1"

        Private Shared Sub Log(text As String)
            If Verbose Then Console.Error.WriteLine(text)
        End Sub

        '------------------------------------------------------------------ login

        Private Sub WritePreLoginResponse(w As TdsWriter)
            ' Options: VERSION, ENCRYPTION (2 = not supported), INSTOPT, THREADID, MARS, terminator.
            Dim data As Byte()() = {
                New Byte() {15, 0, &H7, &HD0, 0, 0},
                New Byte() {2},
                New Byte() {0},
                New Byte() {},
                New Byte() {0}}
            Dim offset As Integer = data.Length * 5 + 1
            For i = 0 To data.Length - 1
                w.U8(i)
                w.U8(offset >> 8) : w.U8(offset And &HFF)
                w.U8(data(i).Length >> 8) : w.U8(data(i).Length And &HFF)
                offset += data(i).Length
            Next
            w.U8(&HFF)
            For Each d In data
                w.Bytes(d)
            Next
        End Sub

        Private Sub HandleLogin(msg As Byte(), w As TdsWriter)
            Dim requested As Integer = BitConverter.ToInt32(msg, 8)
            If requested >= 512 AndAlso requested <= 32767 Then _packetSize = requested
            Dim database As String = "master"
            If msg.Length >= 72 Then
                Dim ib As Integer = BitConverter.ToUInt16(msg, 68)
                Dim cch As Integer = BitConverter.ToUInt16(msg, 70)
                If cch > 0 AndAlso ib + cch * 2 <= msg.Length Then database = Encoding.Unicode.GetString(msg, ib, cch * 2)
            End If
            TdsTokens.EnvChangeString(w, 1, database, "master")
            TdsTokens.Info(w, 5701, "Changed database context to '" & database & "'.", Engine.ServerName)
            TdsTokens.EnvChangeCollation(w)
            TdsTokens.EnvChangeString(w, 2, "us_english", "")
            TdsTokens.LoginAck(w)
            TdsTokens.EnvChangeString(w, 4, _packetSize.ToString(CultureInfo.InvariantCulture), "4096")
            TdsTokens.Done(w, &HFD, 0, 0, 0)
        End Sub

        ''' <summary>TDS 7.2+ requests start with ALL_HEADERS (a DWORD total length).</summary>
        Private Shared Function SkipAllHeaders(msg As Byte()) As Integer
            If msg.Length < 4 Then Return 0
            Dim total As Integer = BitConverter.ToInt32(msg, 0)
            If total >= 4 AndAlso total <= msg.Length AndAlso total < 1024 Then Return total
            Return 0
        End Function

        '------------------------------------------------------------------ RPC

        Private Sub HandleRpc(msg As Byte(), eng As Engine, w As TdsWriter)
            Try
                RunRpcs(msg, eng, w)
            Catch ex As Exception
                ' A request this stand-in cannot read (an unsupported parameter type, for example).
                Dim number As Integer = If(TypeOf ex Is TSqlException, DirectCast(ex, TSqlException).Number, 50000)
                TdsTokens.Error(w, number, 16, ex.Message, Engine.ServerName)
                TdsTokens.Done(w, &HFE, TdsTokens.DoneError, 0, 0)
            End Try
        End Sub

        Private Sub RunRpcs(msg As Byte(), eng As Engine, w As TdsWriter)
            Dim r As New RpcReader(msg, SkipAllHeaders(msg))
            Do
                Dim procName As String
                Dim nameLen As Integer = r.U16()
                If nameLen = &HFFFF Then
                    Dim procId As Integer = r.U16()
                    procName = If(procId = 10, "sp_executesql", "#" & procId)
                Else
                    procName = r.Utf16(nameLen)
                End If
                r.U16()     ' option flags
                Dim params As New List(Of KeyValuePair(Of String, Object))()
                While Not r.AtEnd AndAlso Not r.AtBatchSeparator
                    Dim pname As String = r.Utf16(r.U8())
                    r.U8()  ' status flags
                    params.Add(New KeyValuePair(Of String, Object)(pname, r.TypedValue()))
                End While
                Dim more As Boolean = Not r.AtEnd
                If more Then r.U8()

                Dim name As String = procName.ToLowerInvariant()
                If name.StartsWith("sys.", StringComparison.Ordinal) OrElse name.StartsWith("dbo.", StringComparison.Ordinal) Then name = name.Substring(4)
                If name = "sp_executesql" AndAlso params.Count > 0 Then
                    Dim sql As String = Convert.ToString(params(0).Value, CultureInfo.InvariantCulture)
                    Dim bound As New List(Of KeyValuePair(Of String, Object))()
                    For i = 2 To params.Count - 1
                        Dim pn As String = params(i).Key.ToLowerInvariant()
                        If Not pn.StartsWith("@", StringComparison.Ordinal) Then pn = "@" & pn
                        bound.Add(New KeyValuePair(Of String, Object)(pn, params(i).Value))
                    Next
                    Log("rpc: " & sql & " | " & String.Join(", ", bound.Select(Function(b) b.Key & "=" & Convert.ToString(b.Value, CultureInfo.InvariantCulture))))
                    Dim ok As Boolean = eng.ExecuteBatch(sql, bound, True, w)
                    TdsTokens.ReturnStatus(w, If(ok, 0, -6))
                    TdsTokens.Done(w, &HFE, If(more, TdsTokens.DoneMore, 0) Or If(ok, 0, TdsTokens.DoneError), 0, 0)
                ElseIf name = "sp_reset_connection" Then
                    TdsTokens.Done(w, &HFE, If(more, TdsTokens.DoneMore, 0), 0, 0)
                Else
                    TdsTokens.Error(w, 2812, 16, "Could not find stored procedure '" & procName & "'.", Engine.ServerName)
                    TdsTokens.Done(w, &HFE, TdsTokens.DoneError Or If(more, TdsTokens.DoneMore, 0), 0, 0)
                End If
                If Not more Then Exit Do
            Loop
        End Sub

    End Class

    ''' <summary>Reads RPC parameters: TYPE_INFO and value (MS-TDS 2.2.5), as .NET values that
    ''' SQLite can bind (Long, Double, String, Byte(), Nothing for NULL).</summary>
    Friend Class RpcReader
        Private ReadOnly _b As Byte()
        Private _p As Integer

        Public Sub New(b As Byte(), start As Integer)
            _b = b
            _p = start
        End Sub

        Public ReadOnly Property AtEnd As Boolean
            Get
                Return _p >= _b.Length
            End Get
        End Property

        Public ReadOnly Property AtBatchSeparator As Boolean
            Get
                Return _b(_p) = &HFF OrElse _b(_p) = &H80 OrElse _b(_p) = &HFE
            End Get
        End Property

        Public Function U8() As Integer
            Dim v As Integer = _b(_p)
            _p += 1
            Return v
        End Function

        Public Function U16() As Integer
            Dim v As Integer = BitConverter.ToUInt16(_b, _p)
            _p += 2
            Return v
        End Function

        Private Function Take(n As Integer) As Byte()
            Dim r(n - 1) As Byte
            Array.Copy(_b, _p, r, 0, n)
            _p += n
            Return r
        End Function

        Public Function Utf16(chars As Integer) As String
            Dim s As String = Encoding.Unicode.GetString(_b, _p, chars * 2)
            _p += chars * 2
            Return s
        End Function

        Public Function TypedValue() As Object
            Dim t As Integer = U8()
            Select Case t
                Case &H1F : Return Nothing                                    ' NULL
                Case &H30 : Return CLng(U8())                                 ' tinyint
                Case &H32 : Return CLng(U8())                                 ' bit
                Case &H34 : Return CLng(BitConverter.ToInt16(Take(2), 0))
                Case &H38 : Return CLng(BitConverter.ToInt32(Take(4), 0))
                Case &H7F : Return BitConverter.ToInt64(Take(8), 0)
                Case &H3B : Return CDbl(BitConverter.ToSingle(Take(4), 0))
                Case &H3E : Return BitConverter.ToDouble(Take(8), 0)
                Case &H3C : Return Money(Take(8))
                Case &H7A : Return BitConverter.ToInt32(Take(4), 0) / 10000.0
                Case &H3D : Return DateText(DateTimeValue(Take(8)))
                Case &H3A : Return DateText(SmallDateTimeValue(Take(4)))
                Case &H26, &H68, &H6D, &H6E, &H6F, &H24                      ' INTN BITN FLTN MONEYN DATETIMN GUID
                    U8()                                                      ' max length
                    Dim len As Integer = U8()
                    If len = 0 Then Return Nothing
                    Dim v As Byte() = Take(len)
                    Select Case t
                        Case &H26, &H68
                            Select Case len
                                Case 1 : Return CLng(v(0))
                                Case 2 : Return CLng(BitConverter.ToInt16(v, 0))
                                Case 4 : Return CLng(BitConverter.ToInt32(v, 0))
                                Case Else : Return BitConverter.ToInt64(v, 0)
                            End Select
                        Case &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(v, 0)), BitConverter.ToDouble(v, 0))
                        Case &H6E : Return If(len = 4, BitConverter.ToInt32(v, 0) / 10000.0, Money(v))
                        Case &H6F : Return DateText(If(len = 4, SmallDateTimeValue(v), DateTimeValue(v)))
                        Case Else : Return New Guid(v).ToString()
                    End Select
                Case &H6A, &H6C, &H37, &H3F                                    ' DECIMALN NUMERICN
                    U8()
                    U8()                                                      ' precision
                    Dim scale As Integer = U8()
                    Dim len As Integer = U8()
                    If len = 0 Then Return Nothing
                    Dim v As Byte() = Take(len)
                    Dim mag As New System.Numerics.BigInteger(v.Skip(1).Concat(New Byte() {0}).ToArray())
                    ' Unlike SQL Server, which keeps decimal and numeric values exact, this code
                    ' turns them into a Double, so digits past about 15 significant ones are lost.
                    ' A scale of 0 with a value inside Long range comes back as a Long.
                    Dim d As Double = CDbl(mag) / Math.Pow(10, scale)
                    If v(0) = 0 Then d = -d
                    If scale = 0 AndAlso Math.Abs(d) < 9.2E+18 Then Return CLng(d)
                    Return d
                Case &H28                                                     ' DATEN
                    Dim len As Integer = U8()
                    If len = 0 Then Return Nothing
                    Return DateText(New Date(1, 1, 1).AddDays(Int24(Take(3), 0)))
                Case &H29, &H2A, &H2B                                         ' TIMEN DATETIME2N DATETIMEOFFSETN
                    Dim scale As Integer = U8()
                    Dim len As Integer = U8()
                    If len = 0 Then Return Nothing
                    Dim v As Byte() = Take(len)
                    Dim timeLen As Integer = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                    Dim units As Long = 0
                    For i = timeLen - 1 To 0 Step -1
                        units = (units << 8) Or v(i)
                    Next
                    Dim time As TimeSpan = TimeSpan.FromTicks(units * CLng(Math.Pow(10, 7 - scale)))
                    If t = &H29 Then Return time.ToString("c", CultureInfo.InvariantCulture)
                    ' Any datetimeoffset bytes after the date are ignored, so the offset is
                    ' dropped and the value keeps the UTC time it was sent in. SQL Server stores
                    ' the offset with the value.
                    Dim dt As Date = New Date(1, 1, 1).AddDays(Int24(v, timeLen)).Add(time)
                    Return DateText(dt)
                Case &HA5, &HAD, &HA7, &HAF, &HE7, &HEF                       ' binary and character types
                    Dim maxLen As Integer = U16()
                    If t <> &HA5 AndAlso t <> &HAD Then Take(5)              ' collation
                    Dim data As Byte()
                    If maxLen = &HFFFF Then
                        data = ReadPlp()
                    Else
                        Dim len As Integer = U16()
                        If len = &HFFFF Then Return Nothing
                        data = Take(len)
                    End If
                    If data Is Nothing Then Return Nothing
                    Select Case t
                        Case &HA5, &HAD : Return data
                        ' Char and varchar bytes are decoded as Latin-1, whatever the five
                        ' collation bytes skipped above say. SQL Server uses the code page of that
                        ' collation.
                        Case &HA7, &HAF : Return Encoding.Latin1.GetString(data)
                        Case Else : Return Encoding.Unicode.GetString(data)
                    End Select
                Case &H22, &H23, &H63                                         ' IMAGE TEXT NTEXT
                    Take(4)
                    If t <> &H22 Then Take(5)
                    Dim len As Integer = BitConverter.ToInt32(Take(4), 0)
                    If len < 0 Then Return Nothing
                    Dim data As Byte() = Take(len)
                    Select Case t
                        Case &H22 : Return data
                        Case &H23 : Return Encoding.Latin1.GetString(data)
                        Case Else : Return Encoding.Unicode.GetString(data)
                    End Select
                Case Else
                    Throw New TSqlException(8016, "The parameter type 0x" & t.ToString("X2") & " is not supported by this server.")
            End Select
        End Function

        Private Function ReadPlp() As Byte()
            Dim total As ULong = BitConverter.ToUInt64(Take(8), 0)
            If total = ULong.MaxValue Then Return Nothing
            Dim ms As New MemoryStream()
            Do
                Dim chunk As Integer = BitConverter.ToInt32(Take(4), 0)
                If chunk = 0 Then Exit Do
                ms.Write(_b, _p, chunk)
                _p += chunk
            Loop
            Return ms.ToArray()
        End Function

        Private Shared Function Int24(v As Byte(), offset As Integer) As Integer
            Return v(offset) Or (CInt(v(offset + 1)) << 8) Or (CInt(v(offset + 2)) << 16)
        End Function

        Private Shared Function Money(v As Byte()) As Double
            Dim hi As Long = BitConverter.ToInt32(v, 0)
            Dim lo As Long = BitConverter.ToUInt32(v, 4)
            Return ((hi << 32) Or lo) / 10000.0
        End Function

        Private Shared Function DateTimeValue(v As Byte()) As Date
            Dim days As Integer = BitConverter.ToInt32(v, 0)
            Dim ticks As UInteger = BitConverter.ToUInt32(v, 4)
            Return New Date(1900, 1, 1).AddDays(days).AddMilliseconds(Math.Round(ticks / 0.3))
        End Function

        Private Shared Function SmallDateTimeValue(v As Byte()) As Date
            Return New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2))
        End Function

        ''' <summary>Dates are stored as text, as SQLite's own date functions read them.</summary>
        Private Shared Function DateText(d As Date) As String
            Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
