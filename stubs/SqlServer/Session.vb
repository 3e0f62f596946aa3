' Stand-in for Microsoft SQL Server for this project: one client session, handed to one
' PostgreSQL connection (PRELOGIN, LOGIN7, SQLBatch, RPC, transaction manager requests).
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports Npgsql
Imports NpgsqlTypes

''' <summary>A parameter of an RPC request.</summary>
Public Class Param
    Public Name As String
    Public Output As Boolean
    Public Value As Object
    Public PgType As NpgsqlDbType
End Class

Public Class Session
    Private ReadOnly client As TcpClient
    Private ReadOnly pgConnString As String
    Private pg As NpgsqlConnection
    Private packetSize As Integer = 4096
    Private inTx As Boolean
    Private txId As Long

    Public Sub New(c As TcpClient, pgConn As String)
        client = c
        client.NoDelay = True
        pgConnString = pgConn
    End Sub

    Public Sub Run()
        Dim s = client.GetStream()
        Try
            Do
                Dim m = TdsMessage.Read(s)
                If m Is Nothing Then Exit Do
                Dim w As New TdsWriter
                Try
                    If (m.Status And 8) <> 0 Then ResetConnection(w)
                    Select Case m.Type
                        Case &H12 : PreLogin(w)
                        Case &H10 : Login(m, w)
                        Case 1 : Batch(m, w)
                        Case 3 : Rpc(m, w)
                        Case &HE : TransactionManager(m, w)
                        ' Attention is only acknowledged here with DONE_ATTN. Requests run one at
                        ' a time, so nothing is cancelled, whereas SQL Server stops the batch it
                        ' is running.
                        Case 6 : w.Done(&HFD, &H20, 0, 0)
                    End Select
                Catch ex As Exception
                    w = New TdsWriter
                    w.Error(Message(ex))
                    w.Done(&HFD, 2, 0, 0)
                End Try
                w.Send(s, packetSize)
            Loop
        Catch ex As Exception
        Finally
            If pg IsNot Nothing Then pg.Dispose()
            client.Close()
        End Try
    End Sub

    Private Sub PreLogin(w As TdsWriter)
        ' VERSION, ENCRYPTION (2: not supported), INSTOPT, THREADID, MARS; then their data.
        Dim opts = {{0, 6}, {1, 1}, {2, 1}, {3, 4}, {4, 1}}
        Dim off = 26
        For i = 0 To 4
            w.U8(opts(i, 0)) : w.U8(off >> 8) : w.U8(off) : w.U8(0) : w.U8(opts(i, 1))
            off += opts(i, 1)
        Next
        w.U8(&HFF)
        w.Bytes({15, 0, 7, &HD0, 0, 0}) : w.U8(2) : w.U8(0) : w.I32(0) : w.U8(0)
    End Sub

    Private Sub Login(m As TdsMessage, w As TdsWriter)
        packetSize = BitConverter.ToInt32(m.Data, 8)
        If packetSize < 512 OrElse packetSize > 32767 Then packetSize = 4096
        ' Only the packet size and the database name are read from LOGIN7. User name and password
        ' are not checked, unlike SQL Server. The database is only echoed in ENVCHANGE, because
        ' the PostgreSQL connection string alone picks it.
        m.Pos = BitConverter.ToUInt16(m.Data, 68)
        Dim db = m.UStr(BitConverter.ToUInt16(m.Data, 70))
        Try
            pg = New NpgsqlConnection(pgConnString)
            pg.Open()
        Catch ex As Exception
            w.Error(ex.Message)
            w.Done(&HFD, 2, 0, 0)
            Return
        End Try
        w.EnvString(1, db, "master")
        w.EnvBytes(7, TdsWriter.Collation, {})
        w.LoginAck()
        w.EnvString(4, packetSize.ToString(), "4096")
        w.Done(&HFD, 0, 0, 0)
    End Sub

    ''' <summary>A pooled connection taken again: what its last user left open is rolled back.</summary>
    Private Sub ResetConnection(w As TdsWriter)
        ' Only an open transaction is undone here. SQL Server's reset also clears other session
        ' state, such as temporary tables and SET options, which this stub keeps.
        If Not inTx Then Return
        Exec("ROLLBACK")
        inTx = False
        w.EnvBytes(10, {}, BitConverter.GetBytes(txId))
    End Sub

    Private Sub Batch(m As TdsMessage, w As TdsWriter)
        m.SkipAllHeaders()
        Execute(m.UStr((m.Data.Length - m.Pos) \ 2), New List(Of Param), w, &HFD)
        w.EndMore()
    End Sub

    Private Sub Rpc(m As TdsMessage, w As TdsWriter)
        m.SkipAllHeaders()
        Dim n = m.U16(), proc As String = "sp_executesql"
        If n = &HFFFF Then m.U16() Else proc = m.UStr(n) ' a number is the well-known procedure id
        m.U16() ' option flags
        Dim pars As New List(Of Param)
        While m.Pos < m.Data.Length
            pars.Add(ReadParam(m))
        End While
        If proc.ToLower() = "sp_executesql" Then
            ' The declaration list in sp_executesql's second parameter is dropped. Unlike SQL
            ' Server, each parameter's type comes only from its own TYPE_INFO.
            Execute(CStr(pars(0).Value), pars.Skip(2).ToList(), w, &HFF)
        Else
            CallProc(proc, pars, w)
        End If
        ' The return status is always 0 here, while SQL Server sends the procedure's RETURN value.
        w.ReturnStatus(0)
        w.Done(&HFE, 0, 0, 0)
    End Sub

    Private Sub TransactionManager(m As TdsMessage, w As TdsWriter)
        m.SkipAllHeaders()
        Dim request = m.U16()
        Try
            Select Case request
                Case 5 ' begin
                    Exec("BEGIN")
                    inTx = True : txId += 1
                    w.EnvBytes(8, BitConverter.GetBytes(txId), {})
                Case 7 ' commit
                    Exec("COMMIT")
                    inTx = False
                    w.EnvBytes(9, {}, BitConverter.GetBytes(txId))
                Case 8 ' rollback
                    Exec("ROLLBACK")
                    inTx = False
                    w.EnvBytes(10, {}, BitConverter.GetBytes(txId))
            End Select
            w.Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            w.Error(Message(ex))
            w.Done(&HFD, 2, 0, 0)
        End Try
    End Sub

    Private Sub Exec(sql As String)
        Using c As New NpgsqlCommand(sql, pg)
            c.ExecuteNonQuery()
        End Using
    End Sub

    Private Shared Function Message(ex As Exception) As String
        If TypeOf ex Is PostgresException Then Return DirectCast(ex, PostgresException).MessageText
        Return ex.Message
    End Function

    ''' <summary>Runs T-SQL text: each result set as COLMETADATA, ROWs and DONE; an error as ERROR
    ''' and DONE. Inside a transaction a savepoint undoes just the failed statement.</summary>
    Private Sub Execute(sql As String, pars As List(Of Param), w As TdsWriter, doneToken As Integer)
        Dim names = Translate.Spellings(sql), args As New List(Of NpgsqlParameter)
        Try
            If inTx Then Exec("SAVEPOINT tds")
            Using cmd As New NpgsqlCommand(Translate.ToPostgres(sql, pars, args), pg)
                cmd.Parameters.AddRange(args.ToArray())
                Using r = cmd.ExecuteReader()
                    Dim sets = 0
                    Do
                        If r.FieldCount > 0 Then
                            sets += 1
                            WriteColumns(w, r, names)
                            Dim count = 0L
                            While r.Read()
                                w.U8(&HD1)
                                For i = 0 To r.FieldCount - 1
                                    WriteValue(w, r.GetFieldType(i), If(r.IsDBNull(i), Nothing, r.GetValue(i)))
                                Next
                                count += 1
                            End While
                            w.Done(doneToken, &H11, &HC1, count)
                        End If
                    Loop While r.NextResult()
                    If sets = 0 Then w.Done(doneToken, &H11, 0, Math.Max(r.RecordsAffected, 0))
                End Using
            End Using
            If inTx Then Exec("RELEASE SAVEPOINT tds")
        Catch ex As Exception
            If inTx Then Exec("ROLLBACK TO SAVEPOINT tds")
            w.Error(Message(ex))
            w.Done(doneToken, 3, 0, 0)
        End Try
    End Sub

    ''' <summary>A stored procedure: the PostgreSQL function of that name with the input parameters
    ''' as named arguments; each output parameter comes from the result column of its name.</summary>
    Private Sub CallProc(proc As String, pars As List(Of Param), w As TdsWriter)
        Dim ins = pars.Where(Function(p) Not p.Output).ToList()
        Dim sql = "SELECT * FROM " & proc.ToLower() & "(" &
            String.Join(", ", ins.Select(Function(p, i) p.Name.TrimStart("@"c).ToLower() & " => $" & (i + 1))) & ")"
        Try
            If inTx Then Exec("SAVEPOINT tds")
            Using cmd As New NpgsqlCommand(sql, pg)
                For Each p In ins
                    cmd.Parameters.Add(New NpgsqlParameter With {.Value = p.Value, .NpgsqlDbType = p.PgType})
                Next
                Using r = cmd.ExecuteReader()
                    Dim hasRow = r.Read()
                    For ordinal = 0 To pars.Count - 1
                        If Not pars(ordinal).Output Then Continue For
                        Dim col = -1
                        For i = 0 To r.FieldCount - 1
                            If String.Equals(r.GetName(i), pars(ordinal).Name.TrimStart("@"c), StringComparison.OrdinalIgnoreCase) Then col = i
                        Next
                        Dim t = If(col < 0, GetType(String), r.GetFieldType(col))
                        w.U8(&HAC) : w.U16(ordinal) : w.BVarChar(pars(ordinal).Name) : w.U8(1) : w.I32(0) : w.U16(1)
                        WriteTypeInfo(w, t)
                        WriteValue(w, t, If(Not hasRow OrElse col < 0 OrElse r.IsDBNull(col), Nothing, r.GetValue(col)))
                    Next
                End Using
            End Using
            If inTx Then Exec("RELEASE SAVEPOINT tds")
        Catch ex As Exception
            If inTx Then Exec("ROLLBACK TO SAVEPOINT tds")
            w.Error(Message(ex))
            w.Done(&HFF, 3, 0, 0)
        End Try
    End Sub

    Private Shared Sub WriteColumns(w As TdsWriter, r As NpgsqlDataReader, names As Dictionary(Of String, String))
        w.U8(&H81) : w.U16(r.FieldCount)
        For i = 0 To r.FieldCount - 1
            w.I32(0) : w.U16(1) ' user type; flags: nullable
            WriteTypeInfo(w, r.GetFieldType(i))
            Dim name = r.GetName(i), spelled As String = Nothing
            w.BVarChar(If(names.TryGetValue(name.ToLower(), spelled), spelled, name))
        Next
    End Sub

    ''' <summary>TYPE_INFO: INTN, BITN, FLTN, DATETIMN, else NVARCHAR(4000).</summary>
    Private Shared Sub WriteTypeInfo(w As TdsWriter, t As Type)
        Select Case t
            Case GetType(Short) : w.U8(&H26) : w.U8(2)
            Case GetType(Integer) : w.U8(&H26) : w.U8(4)
            Case GetType(Long) : w.U8(&H26) : w.U8(8)
            Case GetType(Boolean) : w.U8(&H68) : w.U8(1)
            Case GetType(Single) : w.U8(&H6D) : w.U8(4)
            ' Decimal goes out as an 8-byte float rather than SQL Server's exact DECIMAL, so
            ' digits past a double's precision are lost. Any type not listed here, such as a Guid,
            ' goes out as NVARCHAR text.
            Case GetType(Double), GetType(Decimal) : w.U8(&H6D) : w.U8(8)
            Case GetType(DateTime) : w.U8(&H6F) : w.U8(8)
            Case Else : w.U8(&HE7) : w.U16(8000) : w.Bytes(TdsWriter.Collation)
        End Select
    End Sub

    ''' <summary>A value in the form WriteTypeInfo announced for t; Nothing is NULL.</summary>
    Private Shared Sub WriteValue(w As TdsWriter, t As Type, v As Object)
        Select Case t
            Case GetType(Short), GetType(Integer), GetType(Long), GetType(Boolean), GetType(Single),
                 GetType(Double), GetType(Decimal), GetType(DateTime)
                If v Is Nothing Then w.U8(0) : Return
        End Select
        Select Case t
            Case GetType(Short) : w.U8(2) : w.Bytes(BitConverter.GetBytes(CShort(v)))
            Case GetType(Integer) : w.U8(4) : w.I32(v)
            Case GetType(Long) : w.U8(8) : w.Bytes(BitConverter.GetBytes(CLng(v)))
            Case GetType(Boolean) : w.U8(1) : w.U8(If(CBool(v), 1, 0))
            Case GetType(Single) : w.U8(4) : w.Bytes(BitConverter.GetBytes(CSng(v)))
            Case GetType(Double), GetType(Decimal) : w.U8(8) : w.Bytes(BitConverter.GetBytes(CDbl(v)))
            Case GetType(DateTime)
                Dim d = CDate(v)
                If d.Kind = DateTimeKind.Utc Then d = d.ToLocalTime()
                Dim days = (d.Date - New DateTime(1900, 1, 1)).Days
                Dim ticks = CInt(Math.Round((d - d.Date).TotalMilliseconds * 0.3))
                If ticks >= 25920000 Then days += 1 : ticks = 0
                w.U8(8) : w.I32(days) : w.I32(ticks)
            Case Else
                If v Is Nothing Then w.U16(&HFFFF) : Return
                Dim s = Convert.ToString(v, CultureInfo.InvariantCulture)
                ' Text longer than 4000 characters is cut here, while SQL Server sends the whole
                ' value.
                If s.Length > 4000 Then s = s.Substring(0, 4000)
                w.U16(2 * s.Length) : w.Bytes(Encoding.Unicode.GetBytes(s))
        End Select
    End Sub

    ''' <summary>Name, status, TYPE_INFO and value of one RPC parameter.</summary>
    Private Shared Function ReadParam(m As TdsMessage) As Param
        Dim p As New Param With {.Name = m.UStr(m.U8()), .Output = (m.U8() And 1) <> 0}
        Dim t = m.U8()
        Select Case t
            Case &H26, &H68, &H6D, &H6F ' INTN, BITN, FLTN, DATETIMN
                Dim size = m.U8(), n = m.U8()
                p.PgType = If(t = &H68, NpgsqlDbType.Boolean, If(t = &H6F, NpgsqlDbType.Timestamp,
                    If(t = &H6D, If(size = 4, NpgsqlDbType.Real, NpgsqlDbType.Double),
                    If(size = 8, NpgsqlDbType.Bigint, If(size = 4, NpgsqlDbType.Integer, NpgsqlDbType.Smallint)))))
                If n = 0 Then p.Value = DBNull.Value : Return p
                Dim b = m.Bytes(n)
                If t = &H26 Then p.Value = If(n = 8, BitConverter.ToInt64(b, 0), If(n = 4, BitConverter.ToInt32(b, 0),
                    If(n = 2, CObj(BitConverter.ToInt16(b, 0)), CShort(b(0)))))
                If t = &H68 Then p.Value = b(0) <> 0
                If t = &H6D Then p.Value = If(n = 4, CObj(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                If t = &H6F AndAlso n = 8 Then p.Value = New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)) _
                    .AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3))
                If t = &H6F AndAlso n = 4 Then p.Value = New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)) _
                    .AddMinutes(BitConverter.ToUInt16(b, 2))
            Case &H6A, &H6C ' DECIMALN, NUMERICN: sign byte, then the integer, little-endian
                m.U8() : m.U8()
                Dim scale = m.U8(), n = m.U8()
                p.PgType = NpgsqlDbType.Numeric
                If n = 0 Then p.Value = DBNull.Value : Return p
                Dim sign = m.U8(), b(15) As Byte
                Array.Copy(m.Bytes(n - 1), b, n - 1)
                p.Value = New Decimal(BitConverter.ToInt32(b, 0), BitConverter.ToInt32(b, 4), BitConverter.ToInt32(b, 8), sign = 0, CByte(scale))
            Case &HA7, &HAF, &HE7, &HEF, &H23, &H63 ' VARCHAR, CHAR, NVARCHAR, NCHAR, TEXT, NTEXT
                Dim b As Byte()
                p.PgType = NpgsqlDbType.Unknown
                If t = &H23 OrElse t = &H63 Then
                    m.I32() : m.Bytes(5)
                    Dim n = m.I32()
                    b = If(n = -1, Nothing, m.Bytes(n))
                Else
                    Dim size = m.U16()
                    ' The five collation bytes are skipped. Non-Unicode text is always decoded as
                    ' code page 1252, whatever collation the client sent.
                    m.Bytes(5)
                    If size = &HFFFF Then
                        b = m.Plp()
                    Else
                        Dim n = m.U16()
                        b = If(n = &HFFFF, Nothing, m.Bytes(n))
                    End If
                End If
                Dim unicode = t = &HE7 OrElse t = &HEF OrElse t = &H63
                p.Value = If(b Is Nothing, DBNull.Value,
                    CObj(If(unicode, Encoding.Unicode, Encoding.GetEncoding(1252)).GetString(b)))
            Case Else
                ' Other parameter types, such as varbinary or uniqueidentifier, are refused here,
                ' while SQL Server accepts them.
                Throw New NotSupportedException("parameter type 0x" & t.ToString("X2"))
        End Select
        Return p
    End Function
End Class
