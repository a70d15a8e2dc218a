' Stand-in for Microsoft SQL Server (part of the TDS listener): reading and writing TDS 7.4 packets and tokens
' as Mono's System.Data.SqlClient sends and expects them (MS-TDS).
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

''' <summary>One request message from the client: packet type, status of its first packet, and the joined payload.</summary>
Public Class TdsMessage
    Public PacketType As Byte
    Public Status As Byte
    Public Data As Byte()
End Class

''' <summary>A value received from the client (RPC parameter), with the TDS type it came as.</summary>
Public Class TdsValue
    Public Name As String
    Public Value As Object      ' Nothing = NULL; Integer/Long/Boolean/String/DateTime/Byte()
End Class

Public Module TdsConst
    Public Const PT_SQLBATCH As Byte = 1
    Public Const PT_RPC As Byte = 3
    Public Const PT_REPLY As Byte = 4
    Public Const PT_TRANSMGR As Byte = 14
    Public Const PT_LOGIN7 As Byte = 16
    Public Const PT_PRELOGIN As Byte = 18

    Public Const ST_EOM As Byte = 1
    Public Const ST_RESETCONNECTION As Byte = 8
    Public Const ST_RESETCONNECTIONSKIPTRAN As Byte = 16

    Public Const DONE_FINAL As UShort = 0
    Public Const DONE_MORE As UShort = 1
    Public Const DONE_ERROR As UShort = 2
    Public Const DONE_INXACT As UShort = 4
    Public Const DONE_COUNT As UShort = &H10

    Public Const TOK_DONE As Byte = &HFD
    Public Const TOK_DONEPROC As Byte = &HFE
    Public Const TOK_DONEINPROC As Byte = &HFF

    ' SQL_Latin1_General_CP1_CI_AS
    Public ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
End Module

''' <summary>Reads whole messages (one or more packets) from the socket.</summary>
Public Class TdsReader
    Private ReadOnly _s As Stream
    Public Sub New(s As Stream)
        _s = s
    End Sub

    Private Function ReadExact(buf As Byte(), count As Integer) As Boolean
        Dim got = 0
        While got < count
            Dim n = _s.Read(buf, got, count - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ''' <summary>Returns Nothing when the client closed the connection.</summary>
    Public Function ReadMessage() As TdsMessage
        Dim ms As New MemoryStream()
        Dim msg As New TdsMessage()
        Dim first = True
        Dim header(7) As Byte
        Do
            If Not ReadExact(header, 8) Then Return Nothing
            Dim length = (CInt(header(2)) << 8) Or header(3)
            Dim body(length - 9) As Byte
            If length > 8 AndAlso Not ReadExact(body, length - 8) Then Return Nothing
            If first Then
                msg.PacketType = header(0)
                msg.Status = header(1)
                first = False
            End If
            ms.Write(body, 0, length - 8)
            If (header(1) And ST_EOM) <> 0 Then Exit Do
        Loop
        msg.Data = ms.ToArray()
        Return msg
    End Function
End Class

''' <summary>Builds a reply as a token stream, then sends it split into packets of the negotiated size.</summary>
Public Class TdsWriter
    Private ReadOnly _s As Stream
    Private _buf As New MemoryStream()
    Public PacketSize As Integer = 4096

    Public Sub New(s As Stream)
        _s = s
    End Sub

    Public Sub Flush(Optional packetType As Byte = PT_REPLY)
        Dim data = _buf.ToArray()
        _buf = New MemoryStream()
        Dim max = PacketSize - 8
        Dim pos = 0
        Dim id As Byte = 1
        Do
            Dim n = Math.Min(max, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim pkt(n + 7) As Byte
            pkt(0) = packetType
            pkt(1) = If(last, ST_EOM, CByte(0))
            pkt(2) = CByte((n + 8) >> 8)
            pkt(3) = CByte((n + 8) And &HFF)
            ' The SPID field is always 0, while SQL Server puts the session's process ID in these
            ' header bytes.
            pkt(4) = 0 : pkt(5) = 0
            pkt(6) = id : pkt(7) = 0
            Array.Copy(data, pos, pkt, 8, n)
            _s.Write(pkt, 0, pkt.Length)
            pos += n
            id = CByte((id + 1) And &HFF)
            If last Then Exit Do
        Loop
        _s.Flush()
    End Sub

    Public Sub Raw(b As Byte())
        _buf.Write(b, 0, b.Length)
    End Sub
    Public Sub U8(v As Byte)
        _buf.WriteByte(v)
    End Sub
    Public Sub U16(v As Integer)
        _buf.WriteByte(CByte(v And &HFF)) : _buf.WriteByte(CByte((v >> 8) And &HFF))
    End Sub
    Public Sub U32(v As UInteger)
        Raw(BitConverter.GetBytes(v))
    End Sub
    Public Sub I32(v As Integer)
        Raw(BitConverter.GetBytes(v))
    End Sub
    Public Sub I64(v As Long)
        Raw(BitConverter.GetBytes(v))
    End Sub
    Public Sub BVarChar(s As String)
        s = If(s, "")
        U8(CByte(s.Length))
        Raw(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub UsVarChar(s As String)
        s = If(s, "")
        U16(s.Length)
        Raw(Encoding.Unicode.GetBytes(s))
    End Sub

    ' ---- tokens ----
    Private Sub EnvChange(type As Byte, newValue As Byte(), oldValue As Byte())
        U8(&HE3)
        U16(1 + newValue.Length + oldValue.Length)
        U8(type)
        Raw(newValue)
        Raw(oldValue)
    End Sub

    Private Shared Function BVar(s As String) As Byte()
        Dim b = Encoding.Unicode.GetBytes(s)
        Dim r(b.Length) As Byte
        r(0) = CByte(s.Length)
        Array.Copy(b, 0, r, 1, b.Length)
        Return r
    End Function
    Private Shared Function BBytes(b As Byte()) As Byte()
        Dim r(b.Length) As Byte
        r(0) = CByte(b.Length)
        Array.Copy(b, 0, r, 1, b.Length)
        Return r
    End Function

    Public Sub EnvDatabase(newDb As String, oldDb As String)
        EnvChange(1, BVar(newDb), BVar(oldDb))
    End Sub
    Public Sub EnvLanguage(lang As String)
        EnvChange(2, BVar(lang), BVar(""))
    End Sub
    Public Sub EnvPacketSize(size As Integer)
        EnvChange(4, BVar(size.ToString()), BVar(size.ToString()))
    End Sub
    Public Sub EnvCollation()
        EnvChange(7, BBytes(Collation), BBytes(New Byte() {}))
    End Sub
    Public Sub EnvBeginTran(descriptor As Long)
        EnvChange(8, BBytes(BitConverter.GetBytes(descriptor)), BBytes(New Byte() {}))
    End Sub
    Public Sub EnvCommitTran(descriptor As Long)
        EnvChange(9, BBytes(New Byte() {}), BBytes(BitConverter.GetBytes(descriptor)))
    End Sub
    Public Sub EnvRollbackTran(descriptor As Long)
        EnvChange(10, BBytes(New Byte() {}), BBytes(BitConverter.GetBytes(descriptor)))
    End Sub
    Public Sub EnvResetAck()
        EnvChange(18, New Byte() {0}, New Byte() {0})
    End Sub

    Public Sub LoginAck(progName As String)
        Dim nameBytes = Encoding.Unicode.GetBytes(progName)
        U8(&HAD)
        U16(1 + 4 + 1 + nameBytes.Length + 4)
        U8(1)                                  ' SQL_TSQL
        Raw(New Byte() {&H74, 0, 0, &H4})      ' TDS 7.4
        U8(CByte(progName.Length)) : Raw(nameBytes)
        Raw(New Byte() {13, 0, &H10, &H0})     ' server version 13.0.4096
    End Sub

    Public Sub [Error](number As Integer, state As Byte, cls As Byte, msg As String)
        Message(&HAA, number, state, cls, msg)
    End Sub
    Private Sub Message(tok As Byte, number As Integer, state As Byte, cls As Byte, msg As String)
        If msg.Length > 4000 Then msg = msg.Substring(0, 4000)
        ' The server name is fixed, the procedure name is empty and the line number below is
        ' always 1, whereas SQL Server fills them in from where the error was raised.
        Dim server = "SQLSTANDIN"
        U8(tok)
        U16(4 + 1 + 1 + 2 + msg.Length * 2 + 1 + server.Length * 2 + 1 + 0 + 4)
        I32(number) : U8(state) : U8(cls)
        UsVarChar(msg)
        BVarChar(server)
        BVarChar("")
        I32(1)
    End Sub

    Public Sub Done(token As Byte, status As UShort, curCmd As UShort, rowCount As Long)
        U8(token) : U16(status) : U16(curCmd) : I64(rowCount)
    End Sub

    Public Sub ReturnStatus(v As Integer)
        U8(&H79) : I32(v)
    End Sub

    Public Sub PreLoginReply()
        ' VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS, terminator
        Dim opts As New List(Of (Byte, Byte()))
        opts.Add((0, New Byte() {13, 0, &H10, 0, 0, 0}))
        opts.Add((1, New Byte() {2}))
        opts.Add((2, New Byte() {0}))
        opts.Add((3, New Byte() {}))
        opts.Add((4, New Byte() {0}))
        Dim offset = opts.Count * 5 + 1
        For Each o In opts
            U8(o.Item1)
            U8(CByte(offset >> 8)) : U8(CByte(offset And &HFF))
            U8(CByte(o.Item2.Length >> 8)) : U8(CByte(o.Item2.Length And &HFF))
            offset += o.Item2.Length
        Next
        U8(&HFF)
        For Each o In opts
            Raw(o.Item2)
        Next
    End Sub
End Class

''' <summary>Parses the fields of client messages.</summary>
Public Class TdsParser
    Private ReadOnly _d As Byte()
    Public Pos As Integer

    Public Sub New(data As Byte(), Optional start As Integer = 0)
        _d = data
        Pos = start
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= _d.Length
        End Get
    End Property

    Public Function U8() As Byte
        Dim v = _d(Pos) : Pos += 1 : Return v
    End Function
    Public Function U16() As Integer
        Dim v = _d(Pos) Or (CInt(_d(Pos + 1)) << 8) : Pos += 2 : Return v
    End Function
    Public Function I32() As Integer
        Dim v = BitConverter.ToInt32(_d, Pos) : Pos += 4 : Return v
    End Function
    Public Function U32() As UInteger
        Dim v = BitConverter.ToUInt32(_d, Pos) : Pos += 4 : Return v
    End Function
    Public Function I64() As Long
        Dim v = BitConverter.ToInt64(_d, Pos) : Pos += 8 : Return v
    End Function
    Public Function Bytes(n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Array.Copy(_d, Pos, r, 0, n)
        Pos += n
        Return r
    End Function
    Public Function Unicode(chars As Integer) As String
        Dim s = Encoding.Unicode.GetString(_d, Pos, chars * 2)
        Pos += chars * 2
        Return s
    End Function
    Public Function BVarChar() As String
        Return Unicode(U8())
    End Function
    Public Function Rest() As Byte()
        Return Bytes(_d.Length - Pos)
    End Function

    ''' <summary>Skips ALL_HEADERS; returns the transaction descriptor found there (0 if none).</summary>
    Public Function AllHeaders() As Long
        Dim start = Pos
        Dim total = I32()
        Dim descriptor As Long = 0
        While Pos < start + total
            Dim hStart = Pos
            Dim hLen = I32()
            Dim hType = U16()
            If hType = 2 Then descriptor = I64()
            Pos = hStart + hLen
        End While
        Pos = start + total
        Return descriptor
    End Function

    ''' <summary>Reads one RPC parameter: name, status, TYPE_INFO and value, of the types the site sends.</summary>
    Public Function Param() As TdsValue
        Dim p As New TdsValue()
        p.Name = BVarChar()
        ' The status byte is skipped, so output parameters are never sent back as RETURNVALUE
        ' tokens as SQL Server does.
        U8() ' status
        Dim t = U8()
        Select Case t
            Case &H26, &H68, &H6F                               ' INTN BITN DATETIMN
                U8() ' max length
                Dim len = U8()
                If len = 0 Then
                    p.Value = Nothing
                ElseIf t = &H26 Then
                    p.Value = If(len = 4, CObj(I32()), CObj(I64()))
                ElseIf t = &H68 Then
                    p.Value = U8() <> 0
                Else
                    p.Value = ReadDateTime()
                End If
            Case &HE7                                            ' NVARCHAR
                Dim maxLen = U16()
                Bytes(5) ' collation
                Dim raw As Byte() = If(maxLen = &HFFFF, ReadPlp(), ReadUShortLen())
                p.Value = If(raw Is Nothing, Nothing, Encoding.Unicode.GetString(raw))
            Case &HAD                                            ' BINARY (ROWSTAMP)
                p.Value = If(U16() = &HFFFF, ReadPlp(), ReadUShortLen())
            Case Else
                ' Any other TDS type, such as decimal, float or varbinary(max) via other tokens,
                ' throws here, while SQL Server accepts them all.
                Throw New NotSupportedException("TDS parameter type 0x" & t.ToString("X2") & " is not supported by the stand-in.")
        End Select
        Return p
    End Function

    Private Function ReadUShortLen() As Byte()
        Dim len = U16()
        If len = &HFFFF Then Return Nothing
        Return Bytes(len)
    End Function

    Private Function ReadPlp() As Byte()
        Dim total = CULng(I64())
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim chunk = I32()
            If chunk = 0 Then Exit Do
            ms.Write(_d, Pos, chunk)
            Pos += chunk
        Loop
        Return ms.ToArray()
    End Function

    Private Function ReadDateTime() As DateTime
        Dim d = I32()
        Dim ticks = U32()
        Return New DateTime(1900, 1, 1).AddDays(d).AddTicks(CLng(Math.Round(ticks * 10000000.0 / 300.0)))
    End Function
End Class
