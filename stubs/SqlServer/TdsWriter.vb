' SQL Server stand-in (not Microsoft SQL Server): writes the TDS tokens a SQL Server sends back
' (LOGINACK, ENVCHANGE, COLMETADATA, ROW, ERROR, DONE) and cuts them into packets.
Imports System.IO
Imports System.Text

''' <summary>
''' Token methods append to one buffer; Flush cuts it into a single message of numbered packets and
''' empties it, and column plans choose each wire type from the column's type name and, where length
''' or precision is open, from the row values.
''' </summary>
Public Class TdsWriter
    Private ReadOnly buf As New MemoryStream()
    ''' <summary>TDS 7.2 or later: 4-byte user types and line numbers, 8-byte DONE counts, PLP values.</summary>
    Public Tds72 As Boolean = True
    Public ServerName As String = ""
    ''' <summary>SQL_Latin1_General_CP1_CI_AS.</summary>
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub B(ByVal v As Integer)
        buf.WriteByte(CByte(v And &HFF))
    End Sub
    Public Sub Bytes(ByVal v As Byte())
        buf.Write(v, 0, v.Length)
    End Sub
    Public Sub U16(ByVal v As Integer)
        B(v) : B(v >> 8)
    End Sub
    Public Sub I32(ByVal v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Public Sub I64(ByVal v As Long)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Public Sub BVarChar(ByVal s As String)
        If s Is Nothing Then s = ""
        B(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub USVarChar(ByVal s As String)
        If s Is Nothing Then s = ""
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>Sends what was written as one message of packets no larger than packetSize, then clears it.</summary>
    Public Sub Flush(ByVal stream As Stream, ByVal packetType As Integer, ByVal packetSize As Integer)
        Dim data = buf.ToArray()
        buf.SetLength(0)
        Dim room = packetSize - 8
        Dim pos = 0, id = 1
        Do
            Dim n = Math.Min(room, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim pkt(n + 7) As Byte
            pkt(0) = CByte(packetType)
            pkt(1) = CByte(If(last, 1, 0))
            pkt(2) = CByte((n + 8) >> 8) : pkt(3) = CByte((n + 8) And &HFF)
            pkt(6) = CByte(id And &HFF)
            Array.Copy(data, pos, pkt, 8, n)
            stream.Write(pkt, 0, pkt.Length)
            pos += n : id += 1
            If last Then Exit Do
        Loop
        stream.Flush()
    End Sub

    ' ---- tokens ----

    Public Sub EnvChange(ByVal type As Integer, ByVal newValue As String, ByVal oldValue As String)
        B(&HE3) : U16(3 + 2 * newValue.Length + 2 * oldValue.Length) : B(type) : BVarChar(newValue) : BVarChar(oldValue)
    End Sub

    Public Sub CollationChange()
        B(&HE3) : U16(1 + 1 + Collation.Length + 1) : B(7) : B(Collation.Length) : Bytes(Collation) : B(0)
    End Sub

    Public Sub LoginAck(ByVal version As Byte())
        Dim prog = "Microsoft SQL Server"
        B(&HAD) : U16(1 + 4 + 1 + 2 * prog.Length + 4)
        B(1) : Bytes(version) : BVarChar(prog)
        B(16) : B(0) : B(4) : B(&H10) ' 16.0.1040
    End Sub

    Public Sub ErrorToken(ByVal number As Integer, ByVal severity As Integer, ByVal message As String, Optional ByVal proc As String = "")
        If message Is Nothing Then message = ""
        Dim len = 4 + 1 + 1 + 2 + 2 * message.Length + 1 + 2 * ServerName.Length + 1 + 2 * proc.Length + If(Tds72, 4, 2)
        ' State and line number are always sent as 1, not the real state and line SQL Server
        ' reports.
        B(&HAA) : U16(len) : I32(number) : B(1) : B(severity)
        USVarChar(message) : BVarChar(ServerName) : BVarChar(proc)
        If Tds72 Then I32(1) Else U16(1)
    End Sub

    Public Const DoneMore = &H1, DoneError = &H2, DoneCount = &H10, DoneAttn = &H20

    Public Sub Done(ByVal token As Integer, ByVal status As Integer, ByVal curCmd As Integer, ByVal count As Long)
        B(token) : U16(status) : U16(curCmd)
        If Tds72 Then I64(count) Else I32(CInt(count))
    End Sub

    ' ---- result sets ----

    Private Enum Kind
        Int
        Bit
        Float
        Money
        Dec
        [Date]
        NVarChar
        NText
        VarBinary
        Image
    End Enum

    Private Class ColPlan
        Public Kind As Kind
        Public Size As Integer
        Public Precision As Integer
        Public Scale As Integer
    End Class

    Private Function Plan(ByVal col As ResultColumn, ByVal rows As List(Of Object()), ByVal idx As Integer) As ColPlan
        Dim p As New ColPlan()
        Select Case If(col.TypeName, "").ToLowerInvariant()
            Case "int" : p.Kind = Kind.Int : p.Size = 4
            Case "bigint" : p.Kind = Kind.Int : p.Size = 8
            Case "smallint" : p.Kind = Kind.Int : p.Size = 2
            Case "tinyint" : p.Kind = Kind.Int : p.Size = 1
            Case "bit" : p.Kind = Kind.Bit : p.Size = 1
            ' real and smallmoney go out as 8-byte float and money, where SQL Server sends their
            ' 4-byte forms.
            Case "float", "real" : p.Kind = Kind.Float : p.Size = 8
            Case "money", "smallmoney" : p.Kind = Kind.Money : p.Size = 8
            Case "decimal", "numeric"
                p.Kind = Kind.Dec : p.Size = 17
                p.Precision = col.Precision : p.Scale = col.Scale
                If p.Precision <= 0 Then
                    Dim sc = 0, digits = 1
                    For Each r In rows
                        If TypeOf r(idx) Is Decimal Then
                            Dim d = CDec(r(idx))
                            sc = Math.Max(sc, (Decimal.GetBits(d)(3) >> 16) And &HFF)
                            digits = Math.Max(digits, Decimal.Truncate(Math.Abs(d)).ToString(Globalization.CultureInfo.InvariantCulture).Length)
                        End If
                    Next
                    p.Scale = Math.Min(sc, 20)
                    p.Precision = Math.Min(38, Math.Max(18, p.Scale + digits))
                End If
            ' smalldatetime, date and datetime2 all go out as 8-byte datetime, where SQL Server
            ' uses their own wire types (date and datetime2 for TDS 7.3 clients).
            Case "datetime", "smalldatetime", "date", "datetime2" : p.Kind = Kind.Date : p.Size = 8
            Case "varbinary", "binary", "image", "timestamp", "rowversion"
                p.Kind = Kind.VarBinary : p.Size = 8000
                For Each r In rows
                    Dim v = r(idx)
                    If TypeOf v Is Byte() AndAlso CType(v, Byte()).Length > 8000 Then p.Kind = Kind.Image : Exit For
                Next
                If col.Length = -1 OrElse col.TypeName = "image" Then p.Kind = Kind.Image
            ' char, varchar and text columns are always sent as Unicode nvarchar or ntext; a
            ' length of -1 or data over 4000 characters becomes ntext, where SQL Server sends max
            ' types as PLP values under TDS 7.2 and later.
            Case Else ' character types
                p.Kind = Kind.NVarChar
                Dim longest = 0
                For Each r In rows
                    Dim v = r(idx)
                    If v IsNot Nothing AndAlso Not IsDBNull(v) Then longest = Math.Max(longest, ToText(v).Length)
                Next
                If longest > 4000 OrElse col.Length = -1 OrElse col.TypeName = "ntext" OrElse col.TypeName = "text" Then
                    p.Kind = Kind.NText
                ElseIf col.Length > 0 AndAlso col.Length <= 4000 AndAlso longest <= col.Length Then
                    p.Size = col.Length
                Else
                    p.Size = 4000
                End If
        End Select
        Return p
    End Function

    Private Shared Function ToText(ByVal v As Object) As String
        If TypeOf v Is String Then Return CStr(v)
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff")
        If TypeOf v Is Byte() Then Return Encoding.Unicode.GetString(CType(v, Byte()))
        Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Writes COLMETADATA and one ROW token per row.</summary>
    Public Sub ResultSet(ByVal cols As List(Of ResultColumn), ByVal rows As List(Of Object()))
        Dim plans As New List(Of ColPlan)
        For i = 0 To cols.Count - 1
            plans.Add(Plan(cols(i), rows, i))
        Next
        B(&H81) : U16(cols.Count)
        For i = 0 To cols.Count - 1
            Dim p = plans(i)
            ' Every column is marked nullable with user type 0 and no other flags, whatever the
            ' real column allows.
            If Tds72 Then I32(0) Else U16(0)
            U16(&H1) ' nullable
            Select Case p.Kind
                Case Kind.Int : B(&H26) : B(p.Size)
                Case Kind.Bit : B(&H68) : B(1)
                Case Kind.Float : B(&H6D) : B(8)
                Case Kind.Money : B(&H6E) : B(8)
                Case Kind.Dec : B(&H6A) : B(17) : B(p.Precision) : B(p.Scale)
                Case Kind.Date : B(&H6F) : B(8)
                Case Kind.NVarChar : B(&HE7) : U16(p.Size * 2) : Bytes(Collation)
                Case Kind.VarBinary : B(&HA5) : U16(8000)
                Case Kind.NText, Kind.Image
                    If p.Kind = Kind.NText Then B(&H63) Else B(&H22)
                    I32(Integer.MaxValue)
                    If p.Kind = Kind.NText Then Bytes(Collation)
                    If Tds72 Then B(1) : USVarChar("t") Else USVarChar("t")
            End Select
            BVarChar(If(cols(i).Name, ""))
        Next
        For Each r In rows
            B(&HD1)
            For i = 0 To cols.Count - 1
                Value(plans(i), If(i < r.Length, r(i), DBNull.Value))
            Next
        Next
    End Sub

    Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    Private Sub Value(ByVal p As ColPlan, ByVal v As Object)
        Dim isNull = v Is Nothing OrElse IsDBNull(v)
        Try
            Select Case p.Kind
                Case Kind.Int
                    If isNull Then B(0) : Return
                    Dim n = Convert.ToInt64(v, Inv)
                    B(p.Size)
                    Dim bs = BitConverter.GetBytes(n)
                    buf.Write(bs, 0, p.Size)
                Case Kind.Bit
                    If isNull Then B(0) : Return
                    Dim bv As Boolean
                    If TypeOf v Is String Then
                        Dim s = CStr(v).Trim()
                        bv = s = "1" OrElse s.Equals("true", StringComparison.OrdinalIgnoreCase)
                    Else
                        bv = Convert.ToBoolean(v, Inv)
                    End If
                    B(1) : B(If(bv, 1, 0))
                Case Kind.Float
                    If isNull Then B(0) : Return
                    Dim d = Convert.ToDouble(v, Inv)
                    B(8) : Bytes(BitConverter.GetBytes(d))
                Case Kind.Money
                    If isNull Then B(0) : Return
                    Dim m = CLng(Math.Round(Convert.ToDecimal(v, Inv) * 10000D))
                    B(8) : I32(CInt(m >> 32)) : Bytes(BitConverter.GetBytes(CUInt(m And &HFFFFFFFFL)))
                Case Kind.Dec
                    If isNull Then B(0) : Return
                    Dim d = Math.Round(Convert.ToDecimal(v, Inv), p.Scale, MidpointRounding.AwayFromZero)
                    Dim big = Numerics.BigInteger.Parse(Math.Abs(d).ToString("F" & p.Scale, Inv).Replace(".", ""), Inv)
                    B(17) : B(If(d < 0, 0, 1))
                    Dim mag = big.ToByteArray()
                    Dim fixedBytes(15) As Byte
                    Array.Copy(mag, fixedBytes, Math.Min(16, mag.Length))
                    Bytes(fixedBytes)
                Case Kind.Date
                    If isNull Then B(0) : Return
                    Dim dt As DateTime
                    If TypeOf v Is DateTime Then dt = CDate(v) Else dt = DateTime.Parse(ToText(v), Inv)
                    Dim days = CInt((dt.Date - New DateTime(1900, 1, 1)).TotalDays)
                    Dim ticks = Math.Min(25919999, CInt(Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3)))
                    B(8) : I32(days) : I32(ticks)
                Case Kind.NVarChar
                    If isNull Then U16(&HFFFF) : Return
                    Dim bs = Encoding.Unicode.GetBytes(ToText(v))
                    U16(bs.Length) : Bytes(bs)
                Case Kind.VarBinary
                    If isNull Then U16(&HFFFF) : Return
                    Dim bs = BinaryOf(v)
                    U16(bs.Length) : Bytes(bs)
                Case Kind.NText, Kind.Image
                    If isNull Then B(0) : Return
                    Dim bs = If(p.Kind = Kind.NText, Encoding.Unicode.GetBytes(ToText(v)), BinaryOf(v))
                    B(16) : Bytes(New Byte(15) {}) : Bytes(New Byte(7) {})
                    I32(bs.Length) : Bytes(bs)
            End Select
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            ' A value that fails to convert is sent as NULL; SQL Server would raise a conversion
            ' error instead.
            Value(p, DBNull.Value)
        End Try
    End Sub

    Private Shared Function BinaryOf(ByVal v As Object) As Byte()
        If TypeOf v Is Byte() Then Return CType(v, Byte())
        Return Encoding.Unicode.GetBytes(ToText(v))
    End Function
End Class
