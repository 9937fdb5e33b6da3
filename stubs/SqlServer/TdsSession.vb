' Stand-in for Microsoft SQL Server: one client connection speaking TDS 7.4 (MS-TDS) - PRELOGIN without
' encryption, LOGIN7 with SQL authentication for any login, SQL batches, RPC sp_executesql and local transactions,
' answered with COLMETADATA/ROW/DONE and ERROR tokens.

Friend Class TdsSession

    Private Shared LastSpid As Integer = 50
    ''' <summary>SQL_Latin1_General_CP1_CI_AS: LCID 0x0409, case-insensitive, sort id 52.</summary>
    Friend Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Private ReadOnly Client As TcpClient
    Private ReadOnly Net As NetworkStream
    Private ReadOnly Spid As Integer
    Private PacketSize As Integer = 4096
    Private Login As String = ""
    Private Database As String = "master"
    ''' <summary>The database of the open transaction, Nothing when none is open.</summary>
    Private Tx As SqliteConnection

    Public Sub New(ByVal client As TcpClient)
        Me.Client = client
        Net = client.GetStream()
        Spid = Interlocked.Increment(LastSpid)
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim msg As Byte() = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                ' A pooled connection that is handed out again arrives with RESETCONNECTION (0x08/0x10) in the
                ' status of its next request. Nothing of a request outlives it here - each one opens its database
                ' afresh, and SqlClient ends a transaction before it pools the connection - so the session is
                ' already as sp_reset_connection leaves it.
                Select Case type
                    Case &H12 : Send(PreloginReply())
                    Case &H10 : If Not DoLogin(msg) Then Exit Do
                    Case &H1 : Send(Batch(msg))
                    Case &H3 : Send(Rpc(msg))
                    Case &HE : Send(TransactionRequest(msg))
                    Case &H6
                        Dim w As New TokenWriter()
                        w.Done(&HFD, &H20, 0, 0)     ' DONE_ATTN: the request was already answered in full
                        Send(w.ToArray())
                    Case Else
                        Dim w As New TokenWriter()
                        ' Every other packet type, bulk load (0x07) among them, gets only an error
                        ' token here, whereas SQL Server accepts and processes bulk load data.
                        w.ErrorToken(40000 + type, 16, "This request type (0x" & type.ToString("X2") & ") is not supported by the SQL Server stand-in.")
                        w.Done(&HFD, 2, 0, 0)
                        Send(w.ToArray())
                End Select
            Loop
        Catch ex As Exception
            ' A client that goes away ends its session quietly; anything else is logged, and the server keeps running.
            If Not (TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException) Then
                Console.Error.WriteLine("session " & Spid & ": " & ex.ToString())
            End If
        Finally
            If Tx IsNot Nothing Then Tx.Dispose()
            Client.Close()
        End Try
    End Sub

#Region "Packets"

    Private Function ReadFull(ByVal buffer As Byte(), ByVal count As Integer) As Boolean
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = Net.Read(buffer, done, count - done)
            If n <= 0 Then Return False
            done += n
        End While
        Return True
    End Function

    ''' <summary>One message: the packets up to the one with END OF MESSAGE, joined; Nothing when the client has gone.</summary>
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim body As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadFull(header, 8) Then Return Nothing
            type = header(0)
            Dim data(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadFull(data, data.Length) Then Return Nothing
            body.Write(data, 0, data.Length)
        Loop While (header(1) And 1) = 0
        Return body.ToArray()
    End Function

    ''' <summary>Sends a reply (tabular result, type 4) cut into packets of the agreed size.</summary>
    Private Sub Send(ByVal data As Byte())
        Dim packetId As Integer = 1
        Dim pos As Integer = 0
        Do
            Dim n As Integer = Math.Min(PacketSize - 8, data.Length - pos)
            Dim last As Boolean = pos + n >= data.Length
            Dim packet(n + 7) As Byte
            packet(0) = 4
            packet(1) = CByte(If(last, 1, 0))
            packet(2) = CByte((n + 8) >> 8) : packet(3) = CByte((n + 8) And &HFF)
            packet(4) = CByte(Spid >> 8) : packet(5) = CByte(Spid And &HFF)
            packet(6) = CByte(packetId And &HFF)
            Buffer.BlockCopy(data, pos, packet, 8, n)
            Net.Write(packet, 0, packet.Length)
            pos += n : packetId += 1
        Loop While pos < data.Length
        Net.Flush()
    End Sub

#End Region

#Region "PRELOGIN and LOGIN7"

    ''' <summary>VERSION 15.0.2000, ENCRYPTION = ENCRYPT_NOT_SUP, INSTOPT ok, MARS off.</summary>
    Private Shared Function PreloginReply() As Byte()
        ' The ENCRYPTION option is always answered as not supported, and the client's own PRELOGIN
        ' options are never read; SQL Server negotiates encryption from what the client asks for
        ' and can require it.
        Dim options As Byte()() = {New Byte() {15, 0, &H7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        Dim tokens As Byte() = {0, 1, 2, 4}
        Dim w As New MemoryStream()
        Dim offset As Integer = tokens.Length * 5 + 1
        For i As Integer = 0 To tokens.Length - 1
            w.Write({tokens(i), CByte(offset >> 8), CByte(offset And &HFF), 0, CByte(options(i).Length)}, 0, 5)
            offset += options(i).Length
        Next
        w.WriteByte(&HFF)
        For Each o As Byte() In options
            w.Write(o, 0, o.Length)
        Next
        Return w.ToArray()
    End Function

    Private Shared Function LoginField(ByVal msg As Byte(), ByVal at As Integer) As String
        Dim offset As Integer = BitConverter.ToUInt16(msg, at)
        Dim length As Integer = BitConverter.ToUInt16(msg, at + 2)
        Return Encoding.Unicode.GetString(msg, offset, length * 2)
    End Function

    ''' <summary>Any login name is let in; the database is Initial Catalog (master when empty), error 4060 when it does not exist.</summary>
    Private Function DoLogin(ByVal msg As Byte()) As Boolean
        Dim requested As Integer = BitConverter.ToInt32(msg, 8)
        ' Only the login name is read from LOGIN7; the password field is never looked at, so any
        ' login and password are let in, unlike SQL Server, which checks SQL authentication
        ' credentials and fails the login with error 18456 on a mismatch.
        Login = LoginField(msg, 40)
        Dim db As String = LoginField(msg, 68)
        If db = "" Then db = "master"
        Dim w As New TokenWriter()
        Dim found As String = Engine.FindDatabase(db)
        If found Is Nothing Then
            w.ErrorToken(4060, 11, "Cannot open database """ & db & """ requested by the login. The login failed.")
            w.ErrorToken(18456, 14, "Login failed for user '" & Login & "'.")
            w.Done(&HFD, 2, 0, 0)
            Send(w.ToArray())
            Return False
        End If
        Database = found
        w.EnvChange(1, Database, "master")
        w.EnvCollation()
        ' The session language is always us_english and the language field of LOGIN7 is ignored,
        ' whereas SQL Server uses the language the login asks for, or the login's default.
        w.EnvChange(2, "us_english", "")
        w.LoginAck()
        If requested >= 512 AndAlso requested <= 32767 Then
            w.EnvChange(4, requested.ToString(CultureInfo.InvariantCulture), PacketSize.ToString(CultureInfo.InvariantCulture))
            PacketSize = requested
        End If
        w.Done(&HFD, 0, 0, 0)
        Send(w.ToArray())
        Return True
    End Function

#End Region

#Region "Requests"

    ''' <summary>Where the request proper starts, after the ALL_HEADERS block (transaction descriptor).</summary>
    Private Shared Function SkipHeaders(ByVal msg As Byte()) As Integer
        If msg.Length < 4 Then Return 0
        Dim total As Integer = BitConverter.ToInt32(msg, 0)
        Return If(total >= 4 AndAlso total <= msg.Length, total, 0)
    End Function

    Private Function Batch(ByVal msg As Byte()) As Byte()
        Dim pos As Integer = SkipHeaders(msg)
        Dim w As New TokenWriter()
        Respond(w, Encoding.Unicode.GetString(msg, pos, msg.Length - pos), New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase), False)
        Return w.ToArray()
    End Function

    ''' <summary>
    ''' Transaction manager request: BEGIN (5), COMMIT (7) or ROLLBACK (8) of the session's local transaction, answered with
    ''' ENVCHANGE 8, 9 or 10 carrying its 8-byte descriptor.
    ''' </summary>
    Private Function TransactionRequest(ByVal msg As Byte()) As Byte()
        Dim request As Integer = BitConverter.ToUInt16(msg, SkipHeaders(msg))
        Dim descriptor As Byte() = BitConverter.GetBytes(CLng(Spid))
        Dim w As New TokenWriter()
        Try
            If request = 5 AndAlso Tx Is Nothing Then
                Tx = Engine.BeginTransaction(Login, Database)
                w.EnvChange(8, descriptor, {})
            ElseIf (request = 7 OrElse request = 8) AndAlso Tx IsNot Nothing Then
                Dim ending As SqliteConnection = Tx
                Tx = Nothing
                Engine.EndTransaction(ending, request = 7)
                w.EnvChange(If(request = 7, 9, 10), {}, descriptor)
            Else
                Throw New SqlError(3902, "The transaction request " & request & " has no corresponding transaction state here.")
            End If
            w.Done(&HFD, 0, 0, 0)
        Catch ex As SqlError
            w.ErrorToken(ex.Number, ex.Severity, ex.Message)
            w.Done(&HFD, 2, 0, 0)
        Catch ex As SqliteException
            w.ErrorToken(50000, 16, ex.Message)
            w.Done(&HFD, 2, 0, 0)
        End Try
        Return w.ToArray()
    End Function

    ''' <summary>RPC: sp_executesql by id (10) or name, with @stmt, @params and the typed parameter values.</summary>
    Private Function Rpc(ByVal msg As Byte()) As Byte()
        Dim p As Integer = SkipHeaders(msg)
        Dim w As New TokenWriter()
        While p < msg.Length
            Dim proc As String
            Dim nameLength As Integer = BitConverter.ToUInt16(msg, p) : p += 2
            If nameLength = &HFFFF Then
                Dim id As Integer = BitConverter.ToUInt16(msg, p) : p += 2
                proc = If(id = 10, "sp_executesql", "procedure id " & id)
            Else
                proc = Encoding.Unicode.GetString(msg, p, nameLength * 2) : p += nameLength * 2
            End If
            p += 2                                          ' option flags
            Dim values As New List(Of Object)
            Dim pars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            Dim bad As SqlError = Nothing
            While p < msg.Length AndAlso msg(p) <> &H80 AndAlso msg(p) <> &HFF
                Dim name As String = Encoding.Unicode.GetString(msg, p + 1, msg(p) * 2)
                p += 1 + msg(p) * 2 + 1                     ' name, status flags
                Try
                    Dim value As Object = ReadValue(msg, p)
                    values.Add(value)
                    If values.Count > 2 Then pars(name.ToLowerInvariant()) = value
                Catch ex As SqlError
                    bad = ex
                    p = msg.Length
                End Try
            End While
            If p < msg.Length Then p += 1                   ' batch separator
            ' Only sp_executesql runs here. Any other procedure name or id, including other system
            ' procedures such as sp_prepare and sp_execute, ends in error 2812, whereas SQL Server
            ' executes them.
            If bad Is Nothing AndAlso Not proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                bad = New SqlError(2812, "Could not find stored procedure '" & proc & "'.")
            End If
            If bad Is Nothing AndAlso (values.Count = 0 OrElse Not TypeOf values(0) Is String) Then
                bad = New SqlError(214, "Procedure expects parameter '@statement' of type 'ntext/nchar/nvarchar'.")
            End If
            If bad IsNot Nothing Then
                w.ErrorToken(bad.Number, bad.Severity, bad.Message)
                w.Done(&HFE, 2, 0, 0)
            Else
                ' The @params declaration, which is the second value, is never checked against the
                ' values that follow. No RETURNSTATUS or RETURNVALUE tokens are written after the
                ' procedure, whereas SQL Server sends a return status for each RPC and the values
                ' of output parameters.
                Respond(w, CStr(values(0)), pars, True)
            End If
        End While
        Return w.ToArray()
    End Function

    ''' <summary>Runs the statements and writes their results: DONE (batch) or DONEINPROC + DONEPROC (RPC) with counts.</summary>
    Private Sub Respond(ByVal w As TokenWriter, ByVal sql As String, ByVal pars As Dictionary(Of String, Object), ByVal rpc As Boolean)
        Dim err As SqlError = Nothing
        Dim results As List(Of Result) = Engine.Execute(Login, Database, sql, pars, err, Tx)
        For i As Integer = 0 To results.Count - 1
            Dim r As Result = results(i)
            If r.Cols IsNot Nothing Then
                w.ColMetadata(r.Cols)
                For Each row As Object() In r.Rows
                    w.Row(r.Cols, row)
                Next
            End If
            Dim more As Boolean = rpc OrElse i < results.Count - 1 OrElse err IsNot Nothing
            w.Done(If(rpc, &HFF, &HFD), If(more, 1, 0) Or If(r.Count >= 0, &H10, 0), r.CurCmd, Math.Max(r.Count, 0))
        Next
        If err IsNot Nothing Then w.ErrorToken(err.Number, err.Severity, err.Message)
        If rpc Then
            w.Done(&HFE, If(err Is Nothing, 0, 2), 0, 0)
        ElseIf err IsNot Nothing OrElse results.Count = 0 Then
            w.Done(&HFD, If(err Is Nothing, 0, 2), 0, 0)
        End If
    End Sub

    ''' <summary>Reads one RPC parameter (TYPE_INFO and value) as the value SQLite keeps.</summary>
    Private Shared Function ReadValue(ByVal msg As Byte(), ByRef p As Integer) As Object
        Dim type As Byte = msg(p) : p += 1
        Dim data As Byte() = Nothing                                ' Nothing: NULL
        Dim length As Integer
        Dim scale As Integer = 0
        Select Case type
            Case &H1F : Return DBNull.Value
            Case &H30, &H32, &H34, &H38, &H3B, &H7A, &H3A, &H7F, &H3E, &H3C, &H3D   ' fixed-length types
                length = If(type = &H30 OrElse type = &H32, 1, If(type = &H34, 2, If(type = &H7F OrElse type = &H3E OrElse type = &H3C OrElse type = &H3D, 8, 4)))
                data = Slice(msg, p, length) : p += length
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24, &H6A, &H6C   ' one-byte lengths, 0 = NULL
                p += 1
                If type = &H6A OrElse type = &H6C Then scale = msg(p + 1) : p += 2
                length = msg(p) : p += 1
                If length > 0 Then data = Slice(msg, p, length) : p += length
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD              ' two-byte lengths, or PLP for MAX
                Dim maxLength As Integer = BitConverter.ToUInt16(msg, p) : p += 2
                If type <> &HA5 AndAlso type <> &HAD Then p += 5  ' collation
                If maxLength = &HFFFF Then
                    data = ReadPlp(msg, p)
                Else
                    length = BitConverter.ToUInt16(msg, p) : p += 2
                    If length <> &HFFFF Then data = Slice(msg, p, length) : p += length
                End If
            Case &H22, &H23, &H63                                   ' IMAGE, TEXT, NTEXT: four-byte lengths
                p += 4
                If type <> &H22 Then p += 5
                length = BitConverter.ToInt32(msg, p) : p += 4
                If length <> -1 Then data = Slice(msg, p, length) : p += length
            Case Else
                ' Parameter types outside the cases above, such as date, time, datetime2,
                ' datetimeoffset, xml and table-valued parameters, end in error 8016 here, while
                ' SQL Server accepts them.
                Throw New SqlError(8016, "The parameter type 0x" & type.ToString("X2") & " is not supported by the SQL Server stand-in.")
        End Select
        If data Is Nothing Then Return DBNull.Value
        Select Case type
            Case &H30, &H26, &H34, &H38, &H7F
                Select Case data.Length
                    Case 1 : Return CLng(data(0))
                    Case 2 : Return CLng(BitConverter.ToInt16(data, 0))
                    Case 4 : Return CLng(BitConverter.ToInt32(data, 0))
                    Case Else : Return BitConverter.ToInt64(data, 0)
                End Select
            Case &H32, &H68 : Return If(data(0) <> 0, 1L, 0L)
            Case &H3B, &H3E, &H6D : Return If(data.Length = 4, CDbl(BitConverter.ToSingle(data, 0)), BitConverter.ToDouble(data, 0))
            Case &H3C, &H7A, &H6E
                Dim units As Long = If(data.Length = 4, BitConverter.ToInt32(data, 0), (CLng(BitConverter.ToInt32(data, 0)) << 32) Or BitConverter.ToUInt32(data, 4))
                Return CDbl(units / 10000D)
            Case &H3D, &H3A, &H6F
                Dim d As DateTime
                If data.Length = 4 Then
                    d = BaseDate.AddDays(BitConverter.ToUInt16(data, 0)).AddMinutes(BitConverter.ToUInt16(data, 2))
                Else
                    d = FromSqlDateTime(BitConverter.ToInt32(data, 0), BitConverter.ToUInt32(data, 4))
                End If
                Return ToStored(d)
            Case &H24 : Return ToStored(New Guid(data))
            Case &H6A, &H6C
                Dim bits(11) As Byte
                ' At most 12 bytes of the mantissa are kept. A decimal parameter with precision
                ' above 28 arrives as 1 sign byte and 16 mantissa bytes, so its top 4 bytes are
                ' dropped; SQL Server keeps up to 38 digits.
                Buffer.BlockCopy(data, 1, bits, 0, Math.Min(12, data.Length - 1))
                Dim value As New Decimal(BitConverter.ToInt32(bits, 0), BitConverter.ToInt32(bits, 4), BitConverter.ToInt32(bits, 8), data(0) = 0, CByte(scale))
                Return ToStored(value)
            Case &HE7, &HEF, &H63 : Return Encoding.Unicode.GetString(data)
            Case &HA7, &HAF, &H23 : Return Encoding.GetEncoding(1252).GetString(data)
            Case Else : Return data
        End Select
    End Function

    Private Shared Function Slice(ByVal msg As Byte(), ByVal p As Integer, ByVal length As Integer) As Byte()
        Dim data(length - 1) As Byte
        Buffer.BlockCopy(msg, p, data, 0, length)
        Return data
    End Function

    ''' <summary>A partially length-prefixed value: total length (all ones = NULL), then chunks up to a zero-length one.</summary>
    Private Shared Function ReadPlp(ByVal msg As Byte(), ByRef p As Integer) As Byte()
        Dim total As ULong = BitConverter.ToUInt64(msg, p) : p += 8
        If total = ULong.MaxValue Then Return Nothing
        Dim data As New MemoryStream()
        Do
            Dim chunk As Integer = BitConverter.ToInt32(msg, p) : p += 4
            If chunk = 0 Then Exit Do
            data.Write(msg, p, chunk) : p += chunk
        Loop
        Return data.ToArray()
    End Function

#End Region

End Class

''' <summary>Builds a token stream (little-endian, strings UTF-16).</summary>
Friend Class TokenWriter
    Private ReadOnly S As New MemoryStream()

    Public Function ToArray() As Byte()
        Return S.ToArray()
    End Function

    Private Sub B(ByVal v As Integer)
        S.WriteByte(CByte(v And &HFF))
    End Sub

    Private Sub Bytes(ByVal data As Byte())
        S.Write(data, 0, data.Length)
    End Sub

    Private Sub U16(ByVal v As Integer)
        B(v) : B(v >> 8)
    End Sub

    Private Sub I32(ByVal v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Private Sub I64(ByVal v As Long)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Private Sub BVarchar(ByVal s As String)
        If s.Length > 255 Then s = s.Substring(0, 255)
        B(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub Done(ByVal token As Integer, ByVal status As Integer, ByVal curCmd As Integer, ByVal count As Long)
        B(token) : U16(status) : U16(curCmd) : I64(count)
    End Sub

    Public Sub ErrorToken(ByVal number As Integer, ByVal severity As Byte, ByVal message As String)
        Dim server As String = Environment.MachineName
        B(&HAA)
        U16(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4)
        ' The error state is always 1 here, while SQL Server sends the state that belongs to each
        ' error.
        I32(number) : B(1) : B(severity)
        U16(message.Length) : Bytes(Encoding.Unicode.GetBytes(message))
        ' The procedure name is always empty and the line number is always 1, whereas SQL Server
        ' reports the procedure and the line where the error was raised.
        BVarchar(server) : BVarchar("") : I32(1)
    End Sub

    Public Sub EnvChange(ByVal type As Integer, ByVal newValue As String, ByVal oldValue As String)
        B(&HE3) : U16(1 + 1 + newValue.Length * 2 + 1 + oldValue.Length * 2)
        B(type) : BVarchar(newValue) : BVarchar(oldValue)
    End Sub

    Public Sub EnvChange(ByVal type As Integer, ByVal newValue As Byte(), ByVal oldValue As Byte())
        B(&HE3) : U16(1 + 1 + newValue.Length + 1 + oldValue.Length)
        B(type) : B(newValue.Length) : Bytes(newValue) : B(oldValue.Length) : Bytes(oldValue)
    End Sub

    Public Sub EnvCollation()
        B(&HE3) : U16(1 + 1 + 5 + 1)
        B(7) : B(5) : Bytes(TdsSession.Collation) : B(0)
    End Sub

    ''' <summary>LOGINACK for TDS 7.4 (0x74000004), "Microsoft SQL Server" 15.0.2000.</summary>
    Public Sub LoginAck()
        Dim name As String = "Microsoft SQL Server"
        B(&HAD) : U16(1 + 4 + 1 + name.Length * 2 + 4)
        B(1) : Bytes({&H74, 0, 0, 4}) : BVarchar(name) : Bytes({15, 0, &H7, &HD0})
    End Sub

    Public Sub ColMetadata(ByVal cols As List(Of Col))
        B(&H81) : U16(cols.Count)
        For Each c As Col In cols
            ' Every column is flagged nullable, whatever its table declares, while SQL Server
            ' reports each column's real nullability.
            I32(0) : U16(&H9)                       ' user type; flags: nullable, updatability unknown
            Select Case c.Kind
                Case ColKind.NVarChar : B(&HE7) : U16(If(c.Size < 0 OrElse c.Size > 4000, &HFFFF, Math.Max(c.Size, 1) * 2)) : Bytes(TdsSession.Collation)
                Case ColKind.VarBinary : B(&HA5) : U16(If(c.Size < 0 OrElse c.Size > 8000, &HFFFF, Math.Max(c.Size, 1)))
                Case ColKind.Decimal : B(&H6A) : B(17) : B(c.Prec) : B(c.Scale)
                Case ColKind.Bit : B(&H68) : B(1)
                Case ColKind.Float, ColKind.Real : B(&H6D) : B(If(c.Kind = ColKind.Float, 8, 4))
                Case ColKind.Money : B(&H6E) : B(8)
                Case ColKind.DateTime : B(&H6F) : B(8)
                Case ColKind.Guid : B(&H24) : B(16)
                Case Else : B(&H26) : B(FixedSize(c.Kind))
            End Select
            BVarchar(If(c.Name, ""))
        Next
    End Sub

    Private Shared Function FixedSize(ByVal kind As ColKind) As Integer
        Select Case kind
            Case ColKind.BigInt : Return 8
            Case ColKind.SmallInt : Return 2
            Case ColKind.TinyInt : Return 1
            Case Else : Return 4
        End Select
    End Function

    Public Sub Row(ByVal cols As List(Of Col), ByVal values As Object())
        B(&HD1)
        For i As Integer = 0 To cols.Count - 1
            Dim c As Col = cols(i)
            Dim v As Object = values(i)
            Dim long_ As Boolean = c.Size < 0 OrElse (c.Kind = ColKind.NVarChar AndAlso c.Size > 4000) OrElse c.Size > 8000
            If c.Kind = ColKind.NVarChar OrElse c.Kind = ColKind.VarBinary Then
                Dim data As Byte() = Nothing
                If Not TypeOf v Is DBNull Then data = If(TypeOf v Is String, Encoding.Unicode.GetBytes(CStr(v)), CType(v, Byte()))
                If long_ Then
                    If data Is Nothing Then
                        I64(-1)
                    Else
                        I64(data.Length)
                        If data.Length > 0 Then I32(data.Length) : Bytes(data)
                        I32(0)
                    End If
                ElseIf data Is Nothing Then
                    U16(&HFFFF)
                Else
                    U16(data.Length) : Bytes(data)
                End If
                Continue For
            End If
            If TypeOf v Is DBNull Then B(0) : Continue For
            Select Case c.Kind
                Case ColKind.Int : B(4) : I32(CInt(v))
                Case ColKind.BigInt : B(8) : I64(CLng(v))
                Case ColKind.SmallInt : B(2) : U16(CShort(v))
                Case ColKind.TinyInt : B(1) : B(CByte(v))
                Case ColKind.Bit : B(1) : B(If(CBool(v), 1, 0))
                Case ColKind.Float : B(8) : Bytes(BitConverter.GetBytes(CDbl(v)))
                Case ColKind.Real : B(4) : Bytes(BitConverter.GetBytes(CSng(v)))
                Case ColKind.Money
                    Dim units As Long = CLng(CDec(v) * 10000D)
                    B(8) : I32(CInt(units >> 32)) : Bytes(BitConverter.GetBytes(CUInt(units And &HFFFFFFFFL)))
                Case ColKind.DateTime
                    Dim days, ticks As Integer
                    ToSqlDateTime(CDate(v), days, ticks)
                    B(8) : I32(days) : I32(ticks)
                Case ColKind.Guid : B(16) : Bytes(CType(v, Guid).ToByteArray())
                Case ColKind.Decimal
                    Dim d As Decimal = CDec(v)
                    Dim scaled As Decimal = Math.Abs(d)
                    For k As Integer = 1 To c.Scale
                        scaled *= 10D
                    Next
                    Dim bits As Integer() = Decimal.GetBits(Decimal.Truncate(Decimal.Round(scaled)))
                    B(17) : B(If(d < 0, 0, 1)) : I32(bits(0)) : I32(bits(1)) : I32(bits(2)) : I32(0)
            End Select
        Next
    End Sub
End Class
