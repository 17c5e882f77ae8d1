' Part of the stand-in for Microsoft SQL Server: one client connection speaking TDS 7.4
' (pre-login without encryption, LOGIN7 with a SQL login, SQL batches, RPC sp_executesql).
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Friend Class TdsSession
    Private ReadOnly _client As TcpClient
    Private ReadOnly _stream As NetworkStream
    Private _packetSize As Integer = 4096
    Private _packetId As Byte = 1
    Private _db As SqliteRunner

    Public Sub New(client As TcpClient)
        _client = client
        _stream = client.GetStream()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim msg = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : Send(PreLoginResponse())
                    Case &H10 : Login(msg)
                    Case &H1
                        Dim start = SkipHeaders(msg)
                        Send(Execute(Encoding.Unicode.GetString(msg, start, msg.Length - start), New Dictionary(Of String, Object), False))
                    Case &H3 : Rpc(msg)
                    Case &H6
                        Dim w As New TdsWriter
                        w.Done(&HFD, &H20, 0, 0)
                        Send(w.ToArray())
                    Case Else
                        Dim w As New TdsWriter
                        w.ErrorToken(40000, "Unsupported TDS message type " & type)
                        w.Done(&HFD, 2, 0, 0)
                        Send(w.ToArray())
                End Select
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        Finally
            If _db IsNot Nothing Then _db.Dispose()
            _client.Close()
        End Try
    End Sub

    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim body As New MemoryStream
        Do
            Dim header = ReadExact(8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim payload = ReadExact(header(2) * 256 + header(3) - 8)
            If payload Is Nothing Then Return Nothing
            body.Write(payload, 0, payload.Length)
            If (header(1) And 1) = 1 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadExact(count As Integer) As Byte()
        Dim buf(count - 1) As Byte
        Dim got = 0
        While got < count
            Dim n = _stream.Read(buf, got, count - got)
            If n = 0 Then Return Nothing
            got += n
        End While
        Return buf
    End Function

    Private Sub Send(data As Byte())
        Dim pos = 0
        Do
            Dim n = Math.Min(_packetSize - 8, data.Length - pos)
            Dim packet(n + 7) As Byte
            packet(0) = 4
            packet(1) = If(pos + n >= data.Length, 1, 0)
            packet(2) = CByte((n + 8) >> 8)
            packet(3) = CByte((n + 8) And 255)
            packet(6) = _packetId
            _packetId = CByte((_packetId + 1) And 255)
            Buffer.BlockCopy(data, pos, packet, 8, n)
            _stream.Write(packet, 0, packet.Length)
            pos += n
        Loop Until pos >= data.Length
    End Sub

    ' ALL_HEADERS in front of a batch or an RPC: its first DWORD is its own length.
    Private Shared Function SkipHeaders(msg As Byte()) As Integer
        Return BitConverter.ToInt32(msg, 0)
    End Function

    ' Options VERSION, ENCRYPTION (2 = not supported), INSTOPT, THREADID, MARS, then the terminator.
    Private Shared Function PreLoginResponse() As Byte()
        Dim data = {New Byte() {14, 0, 15, 160, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim ms As New MemoryStream
        Dim offset = data.Length * 5 + 1
        For i = 0 To data.Length - 1
            ms.Write(New Byte() {CByte(i), CByte(offset >> 8), CByte(offset And 255), 0, CByte(data(i).Length)}, 0, 5)
            offset += data(i).Length
        Next
        ms.WriteByte(&HFF)
        For Each d In data
            ms.Write(d, 0, d.Length)
        Next
        Return ms.ToArray()
    End Function

    Private Sub Login(msg As Byte())
        Dim field = Function(at As Integer) Encoding.Unicode.GetString(msg, BitConverter.ToUInt16(msg, at), BitConverter.ToUInt16(msg, at + 2) * 2)
        Dim packetSize = BitConverter.ToInt32(msg, 8)
        Dim user = field(40)
        Dim pwd(BitConverter.ToUInt16(msg, 46) * 2 - 1) As Byte
        For i = 0 To pwd.Length - 1
            Dim b = msg(BitConverter.ToUInt16(msg, 44) + i) Xor &HA5
            pwd(i) = CByte(((b And &HF) << 4) Or (b >> 4))
        Next
        Dim database = field(68)
        If database = "" Then database = "master"

        Dim w As New TdsWriter
        If user <> Program.User OrElse Encoding.Unicode.GetString(pwd) <> Program.Password Then
            w.ErrorToken(18456, $"Login failed for user '{user}'.", 14)
            w.Done(&HFD, 2, 0, 0)
            Send(w.ToArray())
            Return
        End If
        Try
            _db = New SqliteRunner(database)
        Catch ex As Exception
            w.ErrorToken(4060, $"Cannot open database ""{database}"" requested by the login. The login failed.", 11)
            w.Done(&HFD, 2, 0, 0)
            Send(w.ToArray())
            Return
        End Try
        If packetSize < 512 OrElse packetSize > 32767 Then packetSize = _packetSize
        w.EnvChange(1, database, "master")
        w.Collation()
        w.EnvChange(4, packetSize.ToString(), _packetSize.ToString())
        w.LoginAck()
        w.Done(&HFD, 0, 0, 0)
        Send(w.ToArray())
        _packetSize = packetSize
    End Sub

    Private Sub Rpc(msg As Byte())
        Try
            RpcCall(msg)
        Catch ex As TdsException
            Dim w As New TdsWriter
            w.ErrorToken(ex.Number, ex.Message)
            w.Done(&HFE, 2, 0, 0)
            Send(w.ToArray())
        End Try
    End Sub

    Private Sub RpcCall(msg As Byte())
        Dim r As New TdsReader(msg, SkipHeaders(msg))
        Dim nameLength = r.U16()
        Dim proc = If(nameLength = &HFFFF, If(r.U16() = 10, "sp_executesql", "?"), r.Text(nameLength))
        r.U16()
        Dim values As New List(Of Object)
        Dim params As New Dictionary(Of String, Object)
        While r.Position < msg.Length
            Dim name = r.Text(r.B())
            Dim status = r.B()
            Dim value = r.Value()
            If values.Count < 2 Then
                values.Add(value)
            ElseIf (status And 2) = 0 Then
                params(name.TrimStart("@"c).ToLowerInvariant()) = value
            End If
        End While
        If Not proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse values.Count = 0 Then
            Dim w As New TdsWriter
            w.ErrorToken(2812, $"Could not find stored procedure '{proc}'.")
            w.Done(&HFE, 2, 0, 0)
            Send(w.ToArray())
            Return
        End If
        Send(Execute(CStr(values(0)), params, True, If(values.Count > 1, CStr(values(1)), "")))
    End Sub

    ' Runs one batch and answers with its result sets, or with an error token; inside an RPC the
    ' statements end with DONEINPROC and the call with a return status and DONEPROC.
    Private Function Execute(sql As String, params As Dictionary(Of String, Object), rpc As Boolean, Optional declaration As String = "") As Byte()
        Dim w As New TdsWriter
        Dim doneToken = If(rpc, &HFF, &HFD)
        Dim results As List(Of ResultSet) = Nothing
        Dim affected As Integer
        Try
            For Each name In SqliteRunner.ParameterNames(sql)
                If Not params.ContainsKey(name) Then
                    Throw New TdsException(8178, $"The parameterized query '({declaration}){sql}' expects the parameter '@{name}', which was not supplied.")
                End If
            Next
            results = _db.Run(sql, params, affected)
        Catch ex As TdsException
            w.ErrorToken(ex.Number, ex.Message)
        Catch ex As Exception
            w.ErrorToken(SqliteRunner.ErrorNumber(ex.Message), ex.Message)
        End Try
        If results Is Nothing Then
            w.Done(doneToken, 2, 0, 0)
        Else
            For Each result In results
                w.Result(result)
                w.Done(doneToken, &H11, &HC1, result.Rows.Count)
            Next
            w.Done(doneToken, If(affected >= 0, &H10, 0), 0, Math.Max(affected, 0))
        End If
        If rpc Then
            w.B(&H79)
            w.I32(0)
            w.Done(&HFE, If(results Is Nothing, 2, 0), 0, 0)
        End If
        Return w.ToArray()
    End Function
End Class

Friend Class TdsException
    Inherits Exception
    Public ReadOnly Number As Integer
    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class

Friend Enum ColumnKind
    Int
    BigInt
    Bit
    Float
    DateTime
    Guid
    NVarChar
    VarBinary
End Enum

Friend Class ResultSet
    Public Names As New List(Of String)
    Public Kinds As New List(Of ColumnKind)
    Public Rows As New List(Of Object())
End Class

Friend Class TdsWriter
    Private ReadOnly _ms As New MemoryStream
    Private ReadOnly _w As New BinaryWriter(_ms)
    Private Shared ReadOnly CollationBytes As Byte() = {9, 4, &HD0, 0, &H34}
    Private Shared ReadOnly BaseDate As New Date(1900, 1, 1)

    Public Function ToArray() As Byte()
        _w.Flush()
        Return _ms.ToArray()
    End Function

    Public Sub B(v As Integer)
        _w.Write(CByte(v))
    End Sub
    Public Sub U16(v As Integer)
        _w.Write(CUShort(v))
    End Sub
    Public Sub I32(v As Integer)
        _w.Write(v)
    End Sub
    Public Sub Bytes(v As Byte())
        _w.Write(v)
    End Sub
    Public Sub BVarChar(s As String)
        B(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub UsVarChar(s As String)
        U16(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub Token(type As Integer, body As TdsWriter)
        Dim data = body.ToArray()
        B(type)
        U16(data.Length)
        Bytes(data)
    End Sub

    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        Dim body As New TdsWriter
        body.B(type)
        body.BVarChar(newValue)
        body.BVarChar(oldValue)
        Token(&HE3, body)
    End Sub

    Public Sub Collation()
        Dim body As New TdsWriter
        body.B(7)
        body.B(CollationBytes.Length)
        body.Bytes(CollationBytes)
        body.B(0)
        Token(&HE3, body)
    End Sub

    Public Sub LoginAck()
        Dim body As New TdsWriter
        body.B(1)
        body.Bytes(New Byte() {&H74, 0, 0, 4})
        body.BVarChar("Microsoft SQL Server")
        body.Bytes(New Byte() {14, 0, 15, 160})
        Token(&HAD, body)
    End Sub

    Public Sub ErrorToken(number As Integer, message As String, Optional severity As Integer = 16)
        Dim body As New TdsWriter
        body.I32(number)
        body.B(1)
        body.B(severity)
        body.UsVarChar(message)
        body.BVarChar("127.0.0.1")
        body.BVarChar("")
        body.I32(1)
        Token(&HAA, body)
    End Sub

    Public Sub Done(token As Integer, status As Integer, command As Integer, count As Long)
        B(token)
        U16(status)
        U16(command)
        _w.Write(count)
    End Sub

    Public Sub Result(result As ResultSet)
        B(&H81)
        U16(result.Names.Count)
        For i = 0 To result.Names.Count - 1
            I32(0)
            U16(1)
            Select Case result.Kinds(i)
                Case ColumnKind.Int : B(&H26) : B(4)
                Case ColumnKind.BigInt : B(&H26) : B(8)
                Case ColumnKind.Bit : B(&H68) : B(1)
                Case ColumnKind.Float : B(&H6D) : B(8)
                Case ColumnKind.DateTime : B(&H6F) : B(8)
                Case ColumnKind.Guid : B(&H24) : B(16)
                Case ColumnKind.NVarChar : B(&HE7) : U16(&HFFFF) : Bytes(CollationBytes)
                Case ColumnKind.VarBinary : B(&HA5) : U16(&HFFFF)
            End Select
            BVarChar(result.Names(i))
        Next
        For Each row In result.Rows
            B(&HD1)
            For i = 0 To row.Length - 1
                Dim v = row(i)
                Dim kind = result.Kinds(i)
                If v Is Nothing OrElse TypeOf v Is DBNull Then
                    If kind = ColumnKind.NVarChar OrElse kind = ColumnKind.VarBinary Then _w.Write(-1L) Else B(0)
                    Continue For
                End If
                Select Case kind
                    Case ColumnKind.Int : B(4) : I32(CInt(v))
                    Case ColumnKind.BigInt : B(8) : _w.Write(CLng(v))
                    Case ColumnKind.Bit : B(1) : B(If(CBool(v), 1, 0))
                    Case ColumnKind.Float : B(8) : _w.Write(CDbl(v))
                    Case ColumnKind.DateTime
                        Dim d = CDate(v)
                        Dim ticks = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                        Dim days = CInt((d.Date - BaseDate).TotalDays)
                        If ticks >= 25920000 Then days += 1 : ticks = 0
                        B(8) : I32(days) : _w.Write(CUInt(ticks))
                    Case ColumnKind.Guid : B(16) : Bytes(CType(v, Guid).ToByteArray())
                    Case Else
                        Dim data = If(kind = ColumnKind.VarBinary, CType(v, Byte()), Encoding.Unicode.GetBytes(CStr(v)))
                        _w.Write(CLng(data.Length))
                        If data.Length > 0 Then I32(data.Length) : Bytes(data)
                        I32(0)
                End Select
            Next
        Next
    End Sub
End Class

Friend Class TdsReader
    Private ReadOnly _d As Byte()
    Public Position As Integer

    Public Sub New(data As Byte(), start As Integer)
        _d = data
        Position = start
    End Sub

    Public Function B() As Integer
        Position += 1
        Return _d(Position - 1)
    End Function
    Public Function U16() As Integer
        Position += 2
        Return BitConverter.ToUInt16(_d, Position - 2)
    End Function
    Public Function Bytes(n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Buffer.BlockCopy(_d, Position, r, 0, n)
        Position += n
        Return r
    End Function
    Public Function Text(chars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(chars * 2))
    End Function

    ' Partially length-prefixed data: total length, then chunks until a zero-length one.
    Private Function Plp() As Byte()
        Dim total = BitConverter.ToUInt64(Bytes(8), 0)
        If total = ULong.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = BitConverter.ToInt32(Bytes(4), 0)
            If n = 0 Then Exit Do
            ms.Write(Bytes(n), 0, n)
        Loop
        Return ms.ToArray()
    End Function

    ' Reads a TYPE_INFO and the value that follows it.
    Public Function Value() As Object
        Dim type = B()
        Select Case type
            Case &H26, &H68, &H6D, &H6F, &H24
                B()
                Dim n = B()
                If n = 0 Then Return DBNull.Value
                Dim d = Bytes(n)
                Select Case type
                    Case &H26 : Return If(n = 1, CLng(d(0)), If(n = 2, CLng(BitConverter.ToInt16(d, 0)), If(n = 4, CLng(BitConverter.ToInt32(d, 0)), BitConverter.ToInt64(d, 0))))
                    Case &H68 : Return d(0) <> 0
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(d, 0)), BitConverter.ToDouble(d, 0))
                    Case &H6F
                        If n = 4 Then Return New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(d, 0)).AddMinutes(BitConverter.ToUInt16(d, 2))
                        Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(d, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, 4) / 0.3))
                    Case Else : Return New Guid(d)
                End Select
            Case &H6A, &H6C
                B()
                B()
                Dim scale = B()
                Dim n = B()
                If n = 0 Then Return DBNull.Value
                Dim positive = B() = 1
                Dim m = Bytes(n - 1)
                Array.Resize(m, 16)
                Return New Decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), Not positive, CByte(scale))
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD
                Dim maxLength = U16()
                If type <> &HA5 AndAlso type <> &HAD Then Bytes(5)
                Dim data As Byte()
                If maxLength = &HFFFF Then
                    data = Plp()
                Else
                    Dim n = U16()
                    data = If(n = &HFFFF, Nothing, Bytes(n))
                End If
                If data Is Nothing Then Return DBNull.Value
                If type = &HE7 OrElse type = &HEF Then Return Encoding.Unicode.GetString(data)
                If type = &HA7 OrElse type = &HAF Then Return Encoding.GetEncoding(1251).GetString(data)
                Return data
            Case Else
                Throw New TdsException(8016, "Unsupported parameter type 0x" & type.ToString("X2"))
        End Select
    End Function
End Class
