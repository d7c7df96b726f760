' SQL Server stand-in (not Microsoft SQL Server): turns the program's T-SQL (parsed by ScriptDom)
' into SQLite text, and gives SQLite the functions, collations and value rules of SQL Server.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite
Imports Microsoft.SqlServer.TransactSql.ScriptDom

''' <summary>Value rules of SQL Server: dates in one canonical text form, conversions, comparisons.</summary>
Public Module SqlValues
    Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"
    Private ReadOnly DateFormats As String() = {"yyyy-MM-dd HH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss.ff", "yyyy-MM-dd HH:mm:ss.f", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm",
        "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.fff", "yyyy-MM-ddTHH:mm:ss", "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.fffffff", "MM/dd/yyyy", "MM/dd/yyyy HH:mm:ss", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss"}

    Public Function ParseDate(ByVal v As Object, ByRef d As DateTime) As Boolean
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return False
        If TypeOf v Is DateTime Then d = CDate(v) : Return True
        If TypeOf v Is String Then
            Dim s = CStr(v).Trim()
            If DateTime.TryParseExact(s, DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d) Then Return True
            Return DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d)
        End If
        If TypeOf v Is Long OrElse TypeOf v Is Double OrElse TypeOf v Is Integer Then
            d = New DateTime(1900, 1, 1).AddDays(CDbl(v)) : Return True
        End If
        Return False
    End Function

    Public Function CanonDate(ByVal d As DateTime) As String
        Return d.ToString(DateFormat, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A value handed in by the front end, as SQLite stores it.</summary>
    Public Function ToSqlite(ByVal v As Object) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        If TypeOf v Is DateTime Then Return CanonDate(CDate(v))
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Decimal OrElse TypeOf v Is Single Then Return CDbl(v)
        If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then Return CLng(v)
        Return v
    End Function

    Public Function NumText(ByVal v As Object) As String
        If TypeOf v Is Double Then
            Dim d = CDbl(v)
            If d = Math.Floor(d) AndAlso Math.Abs(d) < 1.0E+15 Then Return CLng(d).ToString(CultureInfo.InvariantCulture)
            Return d.ToString("R", CultureInfo.InvariantCulture)
        End If
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    Public Function ToDouble(ByVal v As Object) As Object
        If TypeOf v Is Double Then Return v
        If TypeOf v Is Long Then Return CDbl(CLng(v))
        Dim d As Double
        If Double.TryParse(CStr(v).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
        Throw New SqlServerError(8114, "Error converting data type nvarchar to numeric.")
    End Function

    ''' <summary>CONVERT(type, value [, style]) / CAST(value AS type).</summary>
    Public Function ConvertValue(ByVal typeText As String, ByVal v As Object, ByVal style As Object) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        Dim m = Regex.Match(typeText.ToLowerInvariant(), "^([a-z0-9]+)(?:\((max|\d+)(?:,(\d+))?\))?")
        Dim t = m.Groups(1).Value
        Dim n = If(m.Groups(2).Success AndAlso m.Groups(2).Value <> "max", CInt(m.Groups(2).Value), -1)
        Dim st = If(style Is Nothing OrElse TypeOf style Is DBNull, -1, CInt(CDbl(ToDouble(style))))
        Select Case t
            Case "datetime", "smalldatetime", "date", "datetime2"
                Dim d As DateTime
                If Not ParseDate(v, d) Then Throw New SqlServerError(241, "Conversion failed when converting date and/or time from character string.")
                ' Every date type comes back in the same millisecond text here, unlike SQL Server,
                ' which rounds smalldatetime to the minute, rounds datetime to steps of .000, .003
                ' or .007 seconds and keeps up to seven fractional digits for datetime2.
                If t = "date" Then d = d.Date
                Return CanonDate(d)
            Case "char", "varchar", "nchar", "nvarchar", "text", "ntext"
                Dim s As String
                Dim d As DateTime
                If TypeOf v Is String AndAlso (st = 120 OrElse st = 121 OrElse st = 23) AndAlso Regex.IsMatch(CStr(v), "^\d{4}-\d\d-\d\d") AndAlso ParseDate(v, d) Then
                    s = d.ToString(If(st = 23, "yyyy-MM-dd", If(st = 121, DateFormat, "yyyy-MM-dd HH:mm:ss")), CultureInfo.InvariantCulture)
                Else
                    s = NumText(v)
                End If
                If m.Groups(2).Success = False AndAlso t <> "text" AndAlso t <> "ntext" Then n = 30
                If n > 0 AndAlso s.Length > n Then s = s.Substring(0, n)
                Return s
            Case "int", "bigint", "smallint", "tinyint"
                ' A string such as '1.5' is truncated to 1 here, and no range is checked for the
                ' target type, unlike SQL Server, which fails the conversion of '1.5' to int and
                ' raises an arithmetic overflow for a value such as 300 cast to tinyint.
                Return CLng(Math.Truncate(CDbl(ToDouble(v))))
            Case "bit"
                If TypeOf v Is String AndAlso CStr(v).Trim().ToLowerInvariant() = "true" Then Return 1L
                If TypeOf v Is String AndAlso CStr(v).Trim().ToLowerInvariant() = "false" Then Return 0L
                Return If(CDbl(ToDouble(v)) <> 0, 1L, 0L)
            Case "money", "smallmoney"
                Return Math.Round(CDbl(ToDouble(v)), 4)
            Case "decimal", "numeric"
                ' The result stays a Double and the precision is never checked here, unlike SQL
                ' Server, which keeps an exact decimal and raises an arithmetic overflow when the
                ' value has more integer digits than the precision allows.
                Return Math.Round(CDbl(ToDouble(v)), If(m.Groups(3).Success, CInt(m.Groups(3).Value), 0))
            Case "float", "real"
                Return ToDouble(v)
        End Select
        Return v
    End Function

    Public Function CompareText(ByVal a As String, ByVal b As String) As Integer
        Return String.Compare(a.TrimEnd(" "c), b.TrimEnd(" "c), CultureInfo.InvariantCulture, CompareOptions.IgnoreCase)
    End Function

    Public Function CompareDates(ByVal a As String, ByVal b As String) As Integer
        Dim da, db As DateTime
        If ParseDate(a, da) AndAlso ParseDate(b, db) Then Return da.CompareTo(db)
        Return CompareText(a, b)
    End Function

    ''' <summary>A stored value as the front end gets it for a result column of the given type.</summary>
    Public Function FromSqlite(ByVal v As Object, ByVal rc As ResultColumn) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        Try
            Select Case rc.TypeName
                Case "int"
                    If TypeOf v Is String Then v = ToDouble(v)
                    Return CInt(Math.Truncate(CDbl(v)))
                Case "bigint"
                    If TypeOf v Is String Then v = ToDouble(v)
                    Return CLng(Math.Truncate(CDbl(v)))
                Case "bit"
                    If TypeOf v Is String Then Return CLng(ConvertValue("bit", v, Nothing)) <> 0
                    Return CDbl(v) <> 0
                Case "float"
                    Return CDbl(ToDouble(v))
                Case "money", "decimal"
                    Return CDec(Math.Round(CDbl(ToDouble(v)), If(rc.TypeName = "money", 4, Math.Max(rc.Scale, 0))))
                Case "datetime"
                    Dim d As DateTime
                    If ParseDate(v, d) Then Return d
                    Return DBNull.Value
                Case "varbinary", "binary"
                    If TypeOf v Is Byte() Then Return v
                    Return Encoding.UTF8.GetBytes(NumText(v))
                Case Else
                    Return NumText(v)
            End Select
        Catch ex As SqlServerError
            Throw
        Catch
            Return DBNull.Value
        End Try
    End Function

    ''' <summary>Registers SQL Server's collations and the functions the translated text calls.</summary>
    Public Sub RegisterFunctions(ByVal cn As SqliteConnection, ByVal session As SqlSession)
        cn.CreateCollation("TSQL", Function(a As String, b As String) CompareText(a, b))
        cn.CreateCollation("TSQLDT", Function(a As String, b As String) CompareDates(a, b))
        cn.CreateFunction("tsql_getdate", Function() CanonDate(DateTime.Now), False)
        cn.CreateFunction(Of Object, Object, Object)("tsql_convert", Function(t, v) Wrap(session, Function() ConvertValue(CStr(t), v, Nothing)), True)
        cn.CreateFunction(Of Object, Object, Object, Object)("tsql_convert", Function(t, v, s) Wrap(session, Function() ConvertValue(CStr(t), v, s)), True)
        cn.CreateFunction(Of Object, Object, Object)("tsql_left", Function(s, n) If(TypeOf s Is DBNull OrElse TypeOf n Is DBNull, DBNull.Value, CObj(LeftText(NumText(s), CInt(CDbl(ToDouble(n)))))), True)
        If session IsNot Nothing Then
            cn.CreateFunction(Of Object, Object)("object_id", Function(n) session.ObjectId(n), False)
            ' The type argument is ignored in this stub, unlike SQL Server, where OBJECT_ID
            ' returns NULL when the named object is not of the given type.
            cn.CreateFunction(Of Object, Object, Object)("object_id", Function(n, t) session.ObjectId(n), False)
            cn.CreateFunction(Of Object, Object, Object)("objectproperty", Function(id, p) session.ObjectProperty(id, p), False)
            cn.CreateFunction(Of Object, Object, Object, Object)("columnproperty", Function(id, c, p) session.ColumnProperty(id, c, p), False)
        End If
    End Sub

    Private Function Wrap(ByVal session As SqlSession, ByVal f As Func(Of Object)) As Object
        Try
            Return f()
        Catch ex As SqlServerError
            If session IsNot Nothing Then session.PendingError = ex
            Throw
        End Try
    End Function

    Private Function LeftText(ByVal s As String, ByVal n As Integer) As String
        ' A negative length gives an empty string here, unlike SQL Server, which raises an invalid
        ' length error for LEFT.
        If n < 0 Then Return ""
        Return If(s.Length > n, s.Substring(0, n), s)
    End Function
End Module

''' <summary>Gathers the fragments of a statement whose text must change for SQLite.</summary>
Friend Class FragmentCollector
    Inherits TSqlFragmentVisitor
    Public ReadOnly Found As New Dictionary(Of Integer, TSqlFragment)

    Private Sub Add(ByVal f As TSqlFragment)
        If f Is Nothing OrElse f.FirstTokenIndex < 0 Then Return
        Dim old As TSqlFragment = Nothing
        If Found.TryGetValue(f.FirstTokenIndex, old) AndAlso old.LastTokenIndex >= f.LastTokenIndex Then Return
        Found(f.FirstTokenIndex) = f
    End Sub

    Public Overrides Sub Visit(ByVal node As SchemaObjectName)
        Add(node)
    End Sub
    Public Overrides Sub Visit(ByVal node As FunctionCall)
        If node.CallTarget Is Nothing Then Add(node.FunctionName)
    End Sub
    Public Overrides Sub Visit(ByVal node As ConvertCall)
        Add(node)
    End Sub
    Public Overrides Sub Visit(ByVal node As LeftFunctionCall)
        Add(node)
    End Sub
    Public Overrides Sub Visit(ByVal node As CastCall)
        Add(node)
    End Sub
    Public Overrides Sub Visit(ByVal node As QuerySpecification)
        If node.TopRowFilter IsNot Nothing Then Add(node) : Add(node.TopRowFilter)
    End Sub
End Class

''' <summary>Writes one statement (or part of it) as SQLite text.</summary>
Public Class SqlTranslator
    Private ReadOnly _tokens As IList(Of TSqlParserToken)
    Private ReadOnly _session As SqlSession
    Private ReadOnly _repl As Dictionary(Of Integer, TSqlFragment)
    Private ReadOnly _busy As New HashSet(Of TSqlFragment)
    Public ReadOnly NeededCatalogs As New HashSet(Of String)

    Public Sub New(ByVal session As SqlSession, ByVal tokens As IList(Of TSqlParserToken), ByVal root As TSqlFragment)
        _session = session
        _tokens = tokens
        Dim c As New FragmentCollector()
        root.Accept(c)
        _repl = c.Found
    End Sub

    Public Function Tx(ByVal f As TSqlFragment) As String
        If f Is Nothing Then Return ""
        Return Tx(f.FirstTokenIndex, f.LastTokenIndex)
    End Function

    Public Function Tx(ByVal first As Integer, ByVal last As Integer) As String
        Dim sb As New StringBuilder()
        Dim i = first
        Do While i <= last
            Dim node As TSqlFragment = Nothing
            If _repl.TryGetValue(i, node) AndAlso Not _busy.Contains(node) AndAlso node.LastTokenIndex <= last Then
                sb.Append(" ").Append(Handle(node)).Append(" ")
                i = node.LastTokenIndex + 1
                Continue Do
            End If
            Dim tok = _tokens(i)
            Select Case tok.TokenType
                Case TSqlTokenType.UnicodeStringLiteral, TSqlTokenType.AsciiStringLiteral
                    ' SQLite reads a statement only up to a NUL character, so a NUL inside a literal goes in as char(0).
                    Dim lit = If(tok.TokenType = TSqlTokenType.UnicodeStringLiteral, tok.Text.Substring(1), tok.Text)
                    sb.Append(If(lit.Contains(ChrW(0)), "(" & lit.Replace(ChrW(0), "' || char(0) || '") & ")", lit))
                Case TSqlTokenType.Variable : sb.Append(tok.Text.ToLowerInvariant())
                Case TSqlTokenType.SingleLineComment, TSqlTokenType.MultilineComment : sb.Append(" ")
                Case TSqlTokenType.QuotedIdentifier
                    If tok.Text.StartsWith("[") AndAlso sb.Length > 0 AndAlso sb(sb.Length - 1) = "]"c Then sb.Append(" ")
                    If tok.Text.StartsWith("[") AndAlso tok.Text.Contains("]]") Then
                        sb.Append(Q(tok.Text.Substring(1, tok.Text.Length - 2).Replace("]]", "]")))
                    Else
                        sb.Append(tok.Text)
                    End If
                Case Else : sb.Append(tok.Text)
            End Select
            i += 1
        Loop
        Return sb.ToString()
    End Function

    Private Function RawText(ByVal f As TSqlFragment) As String
        Dim sb As New StringBuilder()
        For i = f.FirstTokenIndex To f.LastTokenIndex
            Dim t = _tokens(i)
            If t.TokenType = TSqlTokenType.WhiteSpace OrElse t.TokenType = TSqlTokenType.SingleLineComment OrElse t.TokenType = TSqlTokenType.MultilineComment Then Continue For
            sb.Append(t.Text.Trim("["c, "]"c))
        Next
        Return sb.ToString().ToLowerInvariant()
    End Function

    Private Function Handle(ByVal node As TSqlFragment) As String
        If TypeOf node Is SchemaObjectName Then Return _session.ResolveObjectName(DirectCast(node, SchemaObjectName), Me)
        If TypeOf node Is Identifier Then
            Dim n = DirectCast(node, Identifier).Value.ToLowerInvariant()
            Select Case n
                Case "getdate" : Return "tsql_getdate"
                Case "left" : Return "tsql_left"
            End Select
            Return n
        End If
        If TypeOf node Is ConvertCall Then
            Dim cc = DirectCast(node, ConvertCall)
            Return "tsql_convert('" & RawText(cc.DataType) & "', " & Tx(cc.Parameter) & If(cc.Style IsNot Nothing, ", " & Tx(cc.Style), "") & ")"
        End If
        If TypeOf node Is CastCall Then
            Dim cc = DirectCast(node, CastCall)
            Return "tsql_convert('" & RawText(cc.DataType) & "', " & Tx(cc.Parameter) & ")"
        End If
        If TypeOf node Is LeftFunctionCall Then Return "tsql_left(" & String.Join(", ", DirectCast(node, LeftFunctionCall).Parameters.Select(Function(p) Tx(p))) & ")"
        If TypeOf node Is TopRowFilter Then Return ""
        If TypeOf node Is QuerySpecification Then
            Dim qs = DirectCast(node, QuerySpecification)
            _busy.Add(qs)
            Dim s = Tx(qs.FirstTokenIndex, qs.LastTokenIndex)
            _busy.Remove(qs)
            ' TOP becomes a plain LIMIT here, so PERCENT and WITH TIES are dropped, unlike SQL
            ' Server, which returns that share of the rows or also returns the rows tied with the
            ' last one.
            Return s & " LIMIT " & Tx(qs.TopRowFilter.Expression)
        End If
        Return Tx(node)
    End Function
End Class
