' SQL Server stand-in (not Microsoft SQL Server): one client connection speaking TDS as SQL Server
' does (PRELOGIN, LOGIN7, SQL batches, RPC requests, attention), handing the work to SqlSession.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Reads packets into whole messages, passes each to a handler by packet type and answers known
''' types through the shared TdsWriter, flushing before reading on, so work is strictly serial; the
''' login's session is swapped on reset requests and closed at the end.
''' </summary>
Public Class TdsConnection
    Private ReadOnly client As TcpClient
    Private ReadOnly instance As SqlInstance
    Private stream As NetworkStream
    Private session As SqlSession
    Private packetSize As Integer = 4096
    Private ReadOnly w As New TdsWriter()
    Private tdsVersion As Integer = &H74000004
    Private loginDatabase As String
    Private resetAsked As Boolean

    Public Sub New(ByVal client As TcpClient, ByVal instance As SqlInstance)
        Me.client = client
        Me.instance = instance
        w.ServerName = instance.Name
    End Sub

    Public Sub Run()
        Try
            stream = client.GetStream()
            Do
                Dim type As Integer
                Dim msg = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                ' SQL Server clears session state on the reset bit; here a fresh session on the
                ' login database replaces the old one, which stays in use, with no error sent,
                ' when Connect raises SqlServerError.
                If resetAsked AndAlso session IsNot Nothing Then ResetSession()
                Select Case type
                    Case &H12 : PreLogin()
                    Case &H10 : If Not Login(msg) Then Exit Do
                    Case &H1 : SqlBatch(msg)
                    Case &H3
                        Try
                            Rpc(msg)
                        Catch ex As SqlServerError
                            WriteResults(New List(Of StatementResult) From {New StatementResult With {.ErrorNumber = ex.Number, .ErrorMessage = ex.Message}}, True)
                        End Try
                    ' SQL Server stops the running batch on attention; here the batch has already
                    ' finished before this message is read, so only the acknowledging DONE goes
                    ' out.
                    Case &H6
                        w.Done(&HFD, TdsWriter.DoneAttn, 0, 0)
                        w.Flush(stream, 4, packetSize)
                End Select
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine("connection ended: " & ex.ToString())
        Finally
            Try
                If session IsNot Nothing Then session.Close()
            Catch
            End Try
            client.Close()
        End Try
    End Sub

    ''' <summary>Reads packets up to the one marked end-of-message; Nothing when the client has gone.</summary>
    Private Function ReadMessage(ByRef type As Integer) As Byte()
        Dim ms As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadFully(header, 8) Then Return Nothing
            If ms.Length = 0 Then type = header(0) : resetAsked = (header(1) And &H18) <> 0
            Dim len = (CInt(header(2)) << 8) Or header(3)
            Dim body(len - 9) As Byte
            If len > 8 AndAlso Not ReadFully(body, len - 8) Then Return Nothing
            ms.Write(body, 0, len - 8)
            If (header(1) And 1) <> 0 Then Exit Do
        Loop
        Return ms.ToArray()
    End Function

    Private Function ReadFully(ByVal b As Byte(), ByVal n As Integer) As Boolean
        Dim got = 0
        While got < n
            Dim r = stream.Read(b, got, n - got)
            If r <= 0 Then Return False
            got += r
        End While
        Return True
    End Function

    ''' <summary>
    ''' ENCRYPTION is answered as not supported, so unlike SQL Server no TLS is ever set up and the
    ''' login arrives in clear; version and MARS are fixed and THREADID carries the managed thread
    ''' id.
    ''' </summary>
    Private Sub PreLogin()
        ' VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS (off)
        Dim opts As Byte()() = {New Byte() {16, 0, 4, &H10, 0, 0}, New Byte() {2}, New Byte() {0},
                                BitConverter.GetBytes(Threading.Thread.CurrentThread.ManagedThreadId), New Byte() {0}}
        Dim offset = opts.Length * 5 + 1
        For i = 0 To opts.Length - 1
            w.B(i) : w.B(offset >> 8) : w.B(offset) : w.B(0) : w.B(opts(i).Length)
            offset += opts(i).Length
        Next
        w.B(&HFF)
        For Each o In opts
            w.Bytes(o)
        Next
        w.Flush(stream, 4, packetSize)
    End Sub

    Private Shared Function LoginString(ByVal msg As Byte(), ByVal at As Integer) As String
        Dim off = BitConverter.ToUInt16(msg, at)
        Dim len = BitConverter.ToUInt16(msg, at + 2)
        If len = 0 OrElse off + 2 * len > msg.Length Then Return ""
        Return Encoding.Unicode.GetString(msg, off, 2 * len)
    End Function

    Private Function Login(ByVal msg As Byte()) As Boolean
        tdsVersion = BitConverter.ToInt32(msg, 4)
        Dim major = (tdsVersion >> 24) And &HFF
        w.Tds72 = major >= &H72
        Dim requested = BitConverter.ToInt32(msg, 8)
        ' Only version, packet size and database are read from LOGIN7: unlike SQL Server no user
        ' name or password is checked, so a login is refused only through a SqlServerError from
        ' Connect.
        Dim database = LoginString(msg, 68)
        loginDatabase = database
        Try
            session = instance.Connect(database)
        Catch ex As SqlServerError
            w.ErrorToken(ex.Number, ex.Severity, ex.Message)
            w.Done(&HFD, TdsWriter.DoneError, 0, 0)
            w.Flush(stream, 4, packetSize)
            Return False
        End Try
        Dim ver As Byte()
        If major = &H70 Then
            ver = {7, 0, 0, 0}
        ElseIf major = &H71 Then
            ver = {7, 1, 0, 0}
        Else
            ver = BitConverter.GetBytes(tdsVersion) : Array.Reverse(ver)
        End If
        w.EnvChange(1, session.Database, "master")
        w.CollationChange()
        w.LoginAck(ver)
        Dim newSize = If(requested >= 512 AndAlso requested <= 32767, requested, 4096)
        w.EnvChange(4, newSize.ToString(), packetSize.ToString())
        w.Done(&HFD, 0, 0, 0)
        w.Flush(stream, 4, packetSize)
        packetSize = newSize
        Return True
    End Function

    ''' <summary>A pooled connection taken again (reset bit): a fresh session on the login's database.</summary>
    Private Sub ResetSession()
        Try
            Dim fresh = instance.Connect(loginDatabase)
            session.Close()
            session = fresh
        Catch ex As SqlServerError
        End Try
    End Sub

    ''' <summary>Skips the ALL_HEADERS block that TDS 7.2 and later put before a batch or RPC.</summary>
    Private Function HeadersEnd(ByVal msg As Byte()) As Integer
        If Not w.Tds72 OrElse msg.Length < 4 Then Return 0
        Dim total = BitConverter.ToInt32(msg, 0)
        If total >= 4 AndAlso total <= msg.Length Then Return total
        Return 0
    End Function

    Private Sub SqlBatch(ByVal msg As Byte())
        Dim start = HeadersEnd(msg)
        Dim sql = Encoding.Unicode.GetString(msg, start, msg.Length - start)
        Dim results = Execute(Function() session.ExecuteBatch(sql))
        WriteResults(results, False)
    End Sub

    Private Function Execute(ByVal work As Func(Of List(Of StatementResult))) As List(Of StatementResult)
        Dim results As List(Of StatementResult)
        Try
            results = work()
        Catch ex As SqlServerError
            results = New List(Of StatementResult) From {New StatementResult With {.ErrorNumber = ex.Number, .ErrorMessage = ex.Message, .ErrorSeverity = ex.Severity}}
        Catch ex As Exception
            results = New List(Of StatementResult) From {New StatementResult With {.ErrorNumber = 50000, .ErrorMessage = ex.Message}}
        End Try
        Return results
    End Function

    Private Sub WriteResults(ByVal results As List(Of StatementResult), ByVal inProc As Boolean)
        If results Is Nothing Then results = New List(Of StatementResult)
        Dim token = If(inProc, &HFF, &HFD)
        For i = 0 To results.Count - 1
            Dim r = results(i)
            Dim more = If(i < results.Count - 1 OrElse inProc, TdsWriter.DoneMore, 0)
            If r.ErrorNumber <> 0 Then
                w.ErrorToken(r.ErrorNumber, If(r.ErrorSeverity > 0, r.ErrorSeverity, 16), r.ErrorMessage)
                w.Done(token, more Or TdsWriter.DoneError, 0, 0)
            Else
                If r.Columns IsNot Nothing Then w.ResultSet(r.Columns, r.Rows)
                Dim status = more
                If r.RowCount >= 0 Then status = status Or TdsWriter.DoneCount
                w.Done(token, status, If(r.Columns IsNot Nothing, &HC1, 0), Math.Max(0, r.RowCount))
            End If
        Next
        If inProc Then
            Dim failed = results.Exists(Function(x) x.ErrorNumber <> 0)
            ' RETURNSTATUS is always 0 and no RETURNVALUE tokens follow, so output parameters and
            ' return codes never reach the client as they do from SQL Server.
            w.B(&H79) : w.I32(0) ' RETURNSTATUS
            w.Done(&HFE, If(failed, TdsWriter.DoneError, 0), 0, 0)
        ElseIf results.Count = 0 Then
            w.Done(&HFD, 0, 0, 0)
        End If
        w.Flush(stream, 4, packetSize)
    End Sub

    ' ---- RPC ----

    Private Sub Rpc(ByVal msg As Byte())
        Dim pos = HeadersEnd(msg)
        Dim nameLen = BitConverter.ToUInt16(msg, pos) : pos += 2
        Dim procName As String
        If nameLen = &HFFFF Then
            Dim id = BitConverter.ToUInt16(msg, pos) : pos += 2
            ' SQL Server maps well-known procedure ids such as sp_prepare and sp_execute to system
            ' procedures; here only id 10 is, and others reach ExecuteProcedure named like proc12.
            procName = If(id = 10, "sp_executesql", "proc" & id)
        Else
            procName = Encoding.Unicode.GetString(msg, pos, 2 * nameLen) : pos += 2 * nameLen
        End If
        pos += 2 ' option flags
        Dim names As New List(Of String), values As New List(Of Object)
        While pos < msg.Length
            If msg(pos) = &H80 OrElse msg(pos) = &HFF Then Exit While ' next RPC of a batch: not used
            Dim n = msg(pos) : pos += 1
            Dim pname = Encoding.Unicode.GetString(msg, pos, 2 * n) : pos += 2 * n
            pos += 1 ' status flags
            names.Add(pname)
            values.Add(ReadParamValue(msg, pos))
        End While
        Dim bare = procName
        Dim dot = bare.LastIndexOf("."c)
        If dot >= 0 Then bare = bare.Substring(dot + 1)
        bare = bare.Trim("["c, "]"c)
        Dim results As List(Of StatementResult)
        If bare.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            Dim sql = If(values.Count > 0, Convert.ToString(values(0)), "")
            Dim decls = If(values.Count > 1, Convert.ToString(values(1)), "")
            Dim pars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            Dim declNames = DeclaredNames(decls)
            For i = 2 To values.Count - 1
                Dim pn = names(i)
                If pn = "" AndAlso i - 2 < declNames.Count Then pn = declNames(i - 2)
                If Not pn.StartsWith("@") Then pn = "@" & pn
                pars(pn) = values(i)
            Next
            results = Execute(Function() session.ExecuteBatch(sql, pars))
        Else
            Dim pars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For i = 0 To values.Count - 1
                Dim pn = names(i)
                If pn <> "" AndAlso Not pn.StartsWith("@") Then pn = "@" & pn
                If pn = "" Then pn = "@" & (i + 1)
                pars(pn) = values(i)
            Next
            results = Execute(Function() session.ExecuteProcedure(procName, pars))
        End If
        WriteResults(results, True)
    End Sub

    ''' <summary>The parameter names of an sp_executesql declaration string ("@a nvarchar(10), @b int").</summary>
    Private Shared Function DeclaredNames(ByVal decls As String) As List(Of String)
        Dim list As New List(Of String)
        For Each m As RegularExpressions.Match In RegularExpressions.Regex.Matches(If(decls, ""), "@[\w@#$]+")
            list.Add(m.Value)
        Next
        Return list
    End Function

    Private Shared Function ReadParamValue(ByVal m As Byte(), ByRef p As Integer) As Object
        Dim t = m(p) : p += 1
        Select Case t
            ' fixed-length types
            Case &H30 : p += 1 : Return CInt(m(p - 1))
            Case &H32 : p += 1 : Return m(p - 1) <> 0
            Case &H34 : p += 2 : Return CInt(BitConverter.ToInt16(m, p - 2))
            Case &H38 : p += 4 : Return BitConverter.ToInt32(m, p - 4)
            Case &H7F : p += 8 : Return BitConverter.ToInt64(m, p - 8)
            Case &H3B : p += 4 : Return CDbl(BitConverter.ToSingle(m, p - 4))
            Case &H3E : p += 8 : Return BitConverter.ToDouble(m, p - 8)
            Case &H3C, &H7A, &H3D, &H3A
                Dim size = If(t = &H3C OrElse t = &H3D, 8, 4)
                p += size
                Return FixedValue(t, m, p - size, size)
            ' byte-length types
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24, &H6A, &H6C
                p += 1 ' max length
                Dim scale = 0
                If t = &H6A OrElse t = &H6C Then scale = m(p + 1) : p += 2
                Dim len = m(p) : p += 1
                p += len
                If len = 0 Then Return DBNull.Value
                Select Case t
                    Case &H26
                        Select Case len
                            Case 1 : Return CInt(m(p - 1))
                            Case 2 : Return CInt(BitConverter.ToInt16(m, p - 2))
                            Case 4 : Return BitConverter.ToInt32(m, p - 4)
                            Case Else : Return BitConverter.ToInt64(m, p - 8)
                        End Select
                    Case &H68 : Return m(p - 1) <> 0
                    Case &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(m, p - 4)), BitConverter.ToDouble(m, p - 8))
                    Case &H6E : Return FixedValue(If(len = 8, &H3C, &H7A), m, p - len, len)
                    Case &H6F : Return FixedValue(If(len = 8, &H3D, &H3A), m, p - len, len)
                    Case &H24
                        Dim g(15) As Byte : Array.Copy(m, p - 16, g, 0, 16) : Return New Guid(g).ToString()
                    Case Else ' decimal / numeric
                        Dim mag(len - 1) As Byte
                        Array.Copy(m, p - len + 1, mag, 0, len - 1)
                        Dim big = New Numerics.BigInteger(mag)
                        Dim d = CDec(big) / CDec(Math.Pow(10, scale))
                        Return If(m(p - len) = 0, -d, d)
                End Select
            Case &H28 ' date
                Dim len = m(p) : p += 1 + len
                If len = 0 Then Return DBNull.Value
                Return New DateTime(1, 1, 1).AddDays(m(p - 3) Or (CInt(m(p - 2)) << 8) Or (CInt(m(p - 1)) << 16))
            Case &H29, &H2A, &H2B ' time, datetime2, datetimeoffset
                Dim scale = m(p) : p += 1
                Dim len = m(p) : p += 1 + len
                If len = 0 Then Return DBNull.Value
                Dim tlen = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                Dim start = p - len
                Dim ticks As Long = 0
                For i = tlen - 1 To 0 Step -1
                    ticks = (ticks << 8) Or m(start + i)
                Next
                ticks *= CLng(Math.Pow(10, 7 - scale))
                If t = &H29 Then Return New DateTime(1, 1, 1).AddTicks(ticks)
                Dim days = m(start + tlen) Or (CInt(m(start + tlen + 1)) << 8) Or (CInt(m(start + tlen + 2)) << 16)
                Return New DateTime(1, 1, 1).AddDays(days).AddTicks(ticks)
            Case &H27, &H2F, &H25, &H2D ' legacy varchar/char/varbinary/binary
                p += 1
                If t = &H27 OrElse t = &H2F Then p += 5
                Dim len = m(p) : p += 1 + len
                If t = &H25 OrElse t = &H2D Then
                    Dim bs(len - 1) As Byte : Array.Copy(m, p - len, bs, 0, len) : Return bs
                End If
                ' Single-byte text is decoded with one fixed code page, ignoring the collation
                ' bytes skipped above, where SQL Server uses the code page of the parameter's
                ' collation; TextOrBytes does the same.
                Return Encoding.GetEncoding(28591).GetString(m, p - len, len)
            Case &HA5, &HA7, &HAD, &HAF, &HE7, &HEF
                Dim maxLen = BitConverter.ToUInt16(m, p) : p += 2
                Dim isChar = t = &HA7 OrElse t = &HAF OrElse t = &HE7 OrElse t = &HEF
                If isChar Then p += 5
                Dim data As Byte()
                If maxLen = &HFFFF Then
                    Dim total = BitConverter.ToUInt64(m, p) : p += 8
                    If total = &HFFFFFFFFFFFFFFFFUL Then Return DBNull.Value
                    Dim ms As New MemoryStream()
                    Do
                        Dim chunk = BitConverter.ToInt32(m, p) : p += 4
                        If chunk = 0 Then Exit Do
                        ms.Write(m, p, chunk) : p += chunk
                    Loop
                    data = ms.ToArray()
                Else
                    Dim len = BitConverter.ToUInt16(m, p) : p += 2
                    If len = &HFFFF Then Return DBNull.Value
                    data = New Byte(len - 1) {} : Array.Copy(m, p, data, 0, len) : p += len
                End If
                Return TextOrBytes(t, data)
            Case &H23, &H63, &H22 ' text, ntext, image
                p += 4
                If t <> &H22 Then p += 5
                Dim len = BitConverter.ToInt32(m, p) : p += 4
                If len < 0 Then Return DBNull.Value
                Dim data(len - 1) As Byte : Array.Copy(m, p, data, 0, len) : p += len
                Return TextOrBytes(t, data)
            Case &H1F : Return DBNull.Value
        End Select
        ' SQL Server also takes sql_variant, xml, UDT and table-valued parameters; here they and
        ' any other unlisted type end the RPC with error 8009.
        Throw New SqlServerError(8009, "The incoming tabular data stream (TDS) remote procedure call (RPC) protocol stream is incorrect. Unsupported parameter type 0x" & t.ToString("X2") & ".")
    End Function

    Private Shared Function TextOrBytes(ByVal t As Integer, ByVal data As Byte()) As Object
        Select Case t
            Case &HE7, &HEF, &H63 : Return Encoding.Unicode.GetString(data)
            Case &HA7, &HAF, &H23 : Return Encoding.GetEncoding(28591).GetString(data)
            Case Else : Return data
        End Select
    End Function

    Private Shared Function FixedValue(ByVal t As Integer, ByVal m As Byte(), ByVal at As Integer, ByVal size As Integer) As Object
        Select Case t
            Case &H3C : Return CDec((CLng(BitConverter.ToInt32(m, at)) << 32) Or BitConverter.ToUInt32(m, at + 4)) / 10000D
            Case &H7A : Return CDec(BitConverter.ToInt32(m, at)) / 10000D
            Case &H3D
                Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(m, at)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(m, at + 4) / 0.3))
            Case Else ' smalldatetime
                Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(m, at)).AddMinutes(BitConverter.ToUInt16(m, at + 2))
        End Select
    End Function
End Class
