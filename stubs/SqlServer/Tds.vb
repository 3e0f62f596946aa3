' Stand-in for Microsoft SQL Server for this project: reading and writing TDS 7.4 packets and the
' tokens the stand-in answers with (after the public MS-TDS specification).
Imports System.IO
Imports System.Text

''' <summary>One client message: the packets up to end-of-message, joined.</summary>
Public Class TdsMessage
    Public Type As Byte
    Public Status As Byte
    Public Data As Byte()
    Public Pos As Integer

    Public Shared Function Read(s As Stream) As TdsMessage
        Dim m As New TdsMessage, body As New MemoryStream, first = True
        Do
            Dim h = ReadExact(s, 8)
            If h Is Nothing Then Return Nothing
            If first Then m.Type = h(0) : m.Status = h(1) : first = False
            Dim b = ReadExact(s, h(2) * 256 + h(3) - 8)
            If b Is Nothing Then Return Nothing
            body.Write(b, 0, b.Length)
            If (h(1) And 1) <> 0 Then Exit Do
        Loop
        m.Data = body.ToArray()
        Return m
    End Function

    Private Shared Function ReadExact(s As Stream, n As Integer) As Byte()
        Dim b(n - 1) As Byte, got = 0
        While got < n
            Dim r = s.Read(b, got, n - got)
            If r <= 0 Then Return Nothing
            got += r
        End While
        Return b
    End Function

    Public Function U8() As Integer
        Pos += 1
        Return Data(Pos - 1)
    End Function

    Public Function U16() As Integer
        Pos += 2
        Return BitConverter.ToUInt16(Data, Pos - 2)
    End Function

    Public Function I32() As Integer
        Pos += 4
        Return BitConverter.ToInt32(Data, Pos - 4)
    End Function

    Public Function Bytes(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(Data, Pos, b, 0, n)
        Pos += n
        Return b
    End Function

    ''' <summary>n UCS-2 characters.</summary>
    Public Function UStr(n As Integer) As String
        Pos += 2 * n
        Return Encoding.Unicode.GetString(Data, Pos - 2 * n, 2 * n)
    End Function

    ''' <summary>A PLP value (varchar(max) and the like): chunks up to a zero length.</summary>
    Public Function Plp() As Byte()
        Pos += 8
        If BitConverter.ToUInt64(Data, Pos - 8) = ULong.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = I32()
            If n = 0 Then Exit Do
            ms.Write(Data, Pos, n)
            Pos += n
        Loop
        Return ms.ToArray()
    End Function

    ''' <summary>Skips ALL_HEADERS (its total length counts itself).</summary>
    Public Sub SkipAllHeaders()
        Pos += BitConverter.ToInt32(Data, Pos)
    End Sub
End Class

''' <summary>The tokens of one answer, sent as packets of type 4 when complete.</summary>
Public Class TdsWriter
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34} ' Latin1_General CP1 CI AS
    Private ReadOnly ms As New MemoryStream
    Private lastDone As Long = -1

    Public Sub U8(v As Integer)
        ms.WriteByte(CByte(v And &HFF))
    End Sub

    Public Sub U16(v As Integer)
        U8(v) : U8(v >> 8)
    End Sub

    Public Sub I32(v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub Bytes(b As Byte())
        ms.Write(b, 0, b.Length)
    End Sub

    Public Sub BVarChar(s As String)
        U8(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub UsVarChar(s As String)
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>DONE (FD), DONEPROC (FE) or DONEINPROC (FF).</summary>
    Public Sub Done(token As Integer, status As Integer, curCmd As Integer, count As Long)
        U8(token)
        lastDone = ms.Position
        U16(status) : U16(curCmd) : Bytes(BitConverter.GetBytes(count))
    End Sub

    ''' <summary>Takes the "more" bit off the last DONE written, making it the final one.</summary>
    Public Sub EndMore()
        If lastDone < 0 Then Return
        Dim b = ms.GetBuffer()
        b(CInt(lastDone)) = CByte(b(CInt(lastDone)) And &HFE)
    End Sub

    Public Sub EnvString(type As Integer, newValue As String, oldValue As String)
        U8(&HE3) : U16(3 + 2 * (newValue.Length + oldValue.Length))
        U8(type) : BVarChar(newValue) : BVarChar(oldValue)
    End Sub

    Public Sub EnvBytes(type As Integer, newValue As Byte(), oldValue As Byte())
        U8(&HE3) : U16(3 + newValue.Length + oldValue.Length)
        U8(type) : U8(newValue.Length) : Bytes(newValue) : U8(oldValue.Length) : Bytes(oldValue)
    End Sub

    Public Sub LoginAck()
        Dim name = "SqlServer stand-in"
        U8(&HAD) : U16(10 + 2 * name.Length)
        U8(1) : Bytes({&H74, 0, 0, 4}) : BVarChar(name) : Bytes({15, 0, 7, &HD0})
    End Sub

    Public Sub [Error](message As String)
        If message.Length > 4000 Then message = message.Substring(0, 4000)
        U8(&HAA) : U16(4 + 1 + 1 + 2 + 2 * message.Length + 1 + 1 + 4)
        I32(50000) : U8(1) : U8(16) : UsVarChar(message) : BVarChar("") : BVarChar("") : I32(1)
    End Sub

    Public Sub ReturnStatus(v As Integer)
        U8(&H79) : I32(v)
    End Sub

    Public Sub Send(s As Stream, packetSize As Integer)
        Dim data = ms.ToArray(), pos = 0, id = 1
        Do
            Dim n = Math.Min(packetSize - 8, data.Length - pos)
            Dim last = pos + n >= data.Length
            ' The SPID bytes are always 0 here, where SQL Server puts the session's process id.
            Dim p As Byte() = {4, If(last, 1, 0), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), 0, 0, CByte(id And &HFF), 0}
            Array.Resize(p, n + 8)
            Array.Copy(data, pos, p, 8, n)
            s.Write(p, 0, p.Length)
            pos += n : id += 1
            If last Then Exit Do
        Loop
        s.Flush()
    End Sub
End Class
