' Stand-in for SQL Server, which cannot be had on these machines.
' TDS (MS-TDS) packet framing and token writing: just the part of the protocol that
' Mono's System.Data.SqlClient uses against a SQL Server of TDS version 7.4.
Imports System.IO
Imports System.Text

Namespace SqlServer

    ''' <summary>Packet types of the TDS header.</summary>
    Friend Module TdsPacket
        Public Const SqlBatch As Byte = 1
        Public Const Rpc As Byte = 3
        Public Const TabularResult As Byte = 4
        Public Const Attention As Byte = 6
        Public Const TransactionManager As Byte = 14
        Public Const Login7 As Byte = 16
        Public Const PreLogin As Byte = 18

        Public Const StatusEom As Byte = &H1
        Public Const StatusResetConnection As Byte = &H8

        ''' <summary>Reads one message (all packets up to the one marked end of message).
        ''' Returns Nothing when the client closed the connection.</summary>
        Public Function ReadMessage(s As Stream, ByRef type As Byte, ByRef status As Byte) As Byte()
            Dim body As New MemoryStream()
            Dim header(7) As Byte
            Dim first As Boolean = True
            Do
                If Not ReadExactly(s, header, 8) Then Return Nothing
                Dim len As Integer = (CInt(header(2)) << 8) Or header(3)
                If len < 8 Then Throw New InvalidDataException("bad TDS packet length " & len)
                Dim data(len - 9) As Byte
                If len > 8 AndAlso Not ReadExactly(s, data, len - 8) Then Return Nothing
                If first Then
                    type = header(0)
                    status = header(1)
                    first = False
                End If
                body.Write(data, 0, len - 8)
                If (header(1) And StatusEom) <> 0 Then Exit Do
            Loop
            Return body.ToArray()
        End Function

        Private Function ReadExactly(s As Stream, buf As Byte(), count As Integer) As Boolean
            Dim got As Integer = 0
            While got < count
                Dim n As Integer = s.Read(buf, got, count - got)
                If n <= 0 Then Return False
                got += n
            End While
            Return True
        End Function

        ''' <summary>Sends a message as packets of at most packetSize bytes.</summary>
        Public Sub WriteMessage(s As Stream, type As Byte, payload As Byte(), packetSize As Integer)
            Dim chunk As Integer = Math.Max(packetSize, 512) - 8
            Dim offset As Integer = 0
            Dim packetId As Integer = 1
            Dim out As New MemoryStream()
            Do
                Dim n As Integer = Math.Min(chunk, payload.Length - offset)
                Dim last As Boolean = offset + n >= payload.Length
                Dim total As Integer = n + 8
                out.WriteByte(type)
                out.WriteByte(If(last, StatusEom, CByte(0)))
                out.WriteByte(CByte((total >> 8) And &HFF))
                out.WriteByte(CByte(total And &HFF))
                ' Every packet carries this same fixed SPID, whereas SQL Server puts the id of the
                ' client's own session there.
                out.WriteByte(0) : out.WriteByte(&H33)            ' SPID
                out.WriteByte(CByte(packetId And &HFF))
                out.WriteByte(0)
                out.Write(payload, offset, n)
                offset += n
                packetId += 1
                If last Then Exit Do
            Loop
            Dim bytes As Byte() = out.ToArray()
            s.Write(bytes, 0, bytes.Length)
            s.Flush()
        End Sub
    End Module

    ''' <summary>Little-endian writer for the tokens of a tabular result.</summary>
    Friend Class TdsWriter
        Private ReadOnly _ms As New MemoryStream()

        Public Sub U8(v As Integer)
            _ms.WriteByte(CByte(v And &HFF))
        End Sub

        Public Sub U16(v As Integer)
            U8(v) : U8(v >> 8)
        End Sub

        Public Sub U32(v As UInteger)
            Bytes(BitConverter.GetBytes(v))
        End Sub

        Public Sub I32(v As Integer)
            Bytes(BitConverter.GetBytes(v))
        End Sub

        Public Sub I64(v As Long)
            Bytes(BitConverter.GetBytes(v))
        End Sub

        Public Sub U64(v As ULong)
            Bytes(BitConverter.GetBytes(v))
        End Sub

        Public Sub Bytes(b As Byte())
            _ms.Write(b, 0, b.Length)
        End Sub

        ''' <summary>B_VARCHAR: a byte of character count, then UCS-2.</summary>
        Public Sub BVarChar(s As String)
            If s Is Nothing Then s = ""
            If s.Length > 255 Then s = s.Substring(0, 255)
            U8(s.Length)
            Bytes(Encoding.Unicode.GetBytes(s))
        End Sub

        ''' <summary>US_VARCHAR: a ushort of character count, then UCS-2.</summary>
        Public Sub UsVarChar(s As String)
            If s Is Nothing Then s = ""
            If s.Length > 32000 Then s = s.Substring(0, 32000)
            U16(s.Length)
            Bytes(Encoding.Unicode.GetBytes(s))
        End Sub

        ''' <summary>Clears flag bits of the little-endian ushort at offset (a DONE token's status).</summary>
        Public Sub PatchClearBit(offset As Integer, bits As Integer)
            Dim buf As Byte() = _ms.GetBuffer()
            buf(offset) = CByte(buf(offset) And Not (bits And &HFF))
        End Sub

        Public ReadOnly Property Length As Integer
            Get
                Return CInt(_ms.Length)
            End Get
        End Property

        Public Function ToArray() As Byte()
            Return _ms.ToArray()
        End Function
    End Class

    ''' <summary>Token writers (MS-TDS 2.2.7).</summary>
    Friend Module TdsTokens
        Public Const DoneFinal As Integer = &H0
        Public Const DoneMore As Integer = &H1
        Public Const DoneError As Integer = &H2
        Public Const DoneCount As Integer = &H10
        Public Const DoneAttn As Integer = &H20

        Public Const CmdSelect As Integer = &HC1
        Public Const CmdInsert As Integer = &HC3
        Public Const CmdDelete As Integer = &HC4
        Public Const CmdUpdate As Integer = &HC5

        ''' <summary>Collation sent with every character column (Latin1_General, CI_AS, code page 1252).</summary>
        Public ReadOnly DefaultCollation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

        Public Sub Done(w As TdsWriter, token As Integer, status As Integer, curCmd As Integer, rowCount As Long)
            w.U8(token)              ' &HFD DONE, &HFE DONEPROC, &HFF DONEINPROC
            w.U16(status)
            w.U16(curCmd)
            w.I64(rowCount)
        End Sub

        Public Sub EnvChangeString(w As TdsWriter, type As Integer, newValue As String, oldValue As String)
            Dim inner As New TdsWriter()
            inner.U8(type)
            inner.BVarChar(newValue)
            inner.BVarChar(oldValue)
            Dim b As Byte() = inner.ToArray()
            w.U8(&HE3)
            w.U16(b.Length)
            w.Bytes(b)
        End Sub

        Public Sub EnvChangeCollation(w As TdsWriter)
            w.U8(&HE3)
            w.U16(1 + 1 + DefaultCollation.Length + 1)
            w.U8(7)
            w.U8(DefaultCollation.Length)
            w.Bytes(DefaultCollation)
            w.U8(0)
        End Sub

        Public Sub Info(w As TdsWriter, number As Integer, message As String, serverName As String)
            MessageToken(w, &HAB, number, 0, message, serverName)
        End Sub

        Public Sub [Error](w As TdsWriter, number As Integer, severity As Integer, message As String, serverName As String)
            MessageToken(w, &HAA, number, severity, message, serverName)
        End Sub

        Private Sub MessageToken(w As TdsWriter, token As Integer, number As Integer, severity As Integer, message As String, serverName As String)
            Dim inner As New TdsWriter()
            inner.I32(number)
            ' State and line number are fixed at 1 and the procedure name is left empty, whereas
            ' SQL Server reports the real ones for the failing statement.
            inner.U8(1)                 ' state
            inner.U8(severity)          ' class
            inner.UsVarChar(message)
            inner.BVarChar(serverName)
            inner.BVarChar("")          ' procedure name
            inner.I32(1)                ' line number
            Dim b As Byte() = inner.ToArray()
            w.U8(token)
            w.U16(b.Length)
            w.Bytes(b)
        End Sub

        Public Sub LoginAck(w As TdsWriter)
            Dim inner As New TdsWriter()
            inner.U8(1)                                      ' interface: SQL_TSQL
            ' This version goes out whatever version the client's LOGIN7 asked for, whereas SQL
            ' Server answers with the lower of its own version and the client's.
            inner.Bytes(New Byte() {&H74, &H0, &H0, &H4})    ' TDS 7.4, sent high byte first
            inner.BVarChar("Microsoft SQL Server")
            inner.Bytes(New Byte() {15, 0, &H7, &HD0})       ' 15.0.2000
            Dim b As Byte() = inner.ToArray()
            w.U8(&HAD)
            w.U16(b.Length)
            w.Bytes(b)
        End Sub

        Public Sub ReturnStatus(w As TdsWriter, value As Integer)
            w.U8(&H79)
            w.I32(value)
        End Sub
    End Module

End Namespace
