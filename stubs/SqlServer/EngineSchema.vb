' SQL Server stand-in (not Microsoft SQL Server): the metadata SQL Server keeps for each database
' (column types, identity, defaults, constraints, procedures), stored in the SQLite file itself,
' the SQLite tables built from it, and the catalog views (INFORMATION_SCHEMA, sysobjects...).
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Public Class ColumnMeta
    Public Name As String
    Public TypeName As String = "int"
    Public Length As Integer
    Public Precision As Integer
    Public Scale As Integer
    Public Nullable As Boolean = True
    Public Identity As Boolean
    Public Seed As Long = 1
    Public Incr As Long = 1
    Public DefaultText As String = ""
    Public DefaultName As String = ""

    Public Function Clone() As ColumnMeta
        Return DirectCast(MemberwiseClone(), ColumnMeta)
    End Function

    Public ReadOnly Property IsChar As Boolean
        Get
            Return TypeInfo.IsCharType(TypeName)
        End Get
    End Property
End Class

Public Class TableMeta
    Public Name As String
    Public Id As Integer
    Public Columns As New List(Of ColumnMeta)
    Public PkName As String = ""
    Public PkColumns As New List(Of String)

    Public Function FindColumn(ByVal n As String) As ColumnMeta
        For Each c In Columns
            If String.Equals(c.Name, n, StringComparison.OrdinalIgnoreCase) Then Return c
        Next
        Return Nothing
    End Function

    Public Function Clone() As TableMeta
        Dim t As New TableMeta With {.Name = Name, .Id = Id, .PkName = PkName}
        For Each c In Columns : t.Columns.Add(c.Clone()) : Next
        t.PkColumns.AddRange(PkColumns)
        Return t
    End Function
End Class

Public Class ProcMeta
    Public Name As String
    Public Id As Integer
    Public Text As String
    Public Params As New List(Of ColumnMeta)
End Class

''' <summary>Type names, lengths and codes as SQL Server reports them.</summary>
Public Module TypeInfo
    Public Function IsCharType(ByVal t As String) As Boolean
        Return {"char", "varchar", "nchar", "nvarchar", "text", "ntext"}.Contains(t)
    End Function

    Public Function IsRealType(ByVal t As String) As Boolean
        Return {"money", "smallmoney", "decimal", "numeric"}.Contains(t)
    End Function

    Public Function IsDateType(ByVal t As String) As Boolean
        Return {"datetime", "smalldatetime", "date", "datetime2"}.Contains(t)
    End Function

    Public ReadOnly AllTypes As String() = {"image", "text", "uniqueidentifier", "tinyint", "smallint", "int", "smalldatetime", "real", "money", "datetime", "float", "ntext", "bit", "decimal", "numeric", "smallmoney", "bigint", "varbinary", "varchar", "binary", "char", "nvarchar", "nchar"}
    Private ReadOnly Codes As Integer() = {34, 35, 36, 48, 52, 56, 58, 59, 60, 61, 62, 99, 104, 106, 108, 122, 127, 165, 167, 173, 175, 231, 239}

    ''' <summary>systypes' xtype for a type name.</summary>
    Public Function TypeCode(ByVal t As String) As Integer
        Dim i = Array.IndexOf(AllTypes, t)
        Return If(i < 0, 231, Codes(i))
    End Function

    ''' <summary>Fills precision/scale/length defaults the way SQL Server does for a declared type.</summary>
    Public Sub Normalize(ByVal c As ColumnMeta, ByVal args As List(Of String))
        Dim t = c.TypeName.ToLowerInvariant()
        If t = "float" AndAlso args.Count > 0 AndAlso Val(args(0)) <= 24 Then t = "real"
        If t = "integer" Then t = "int"
        If t = "character" Then t = "char"
        c.TypeName = t
        Select Case t
            Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary"
                If args.Count = 0 Then
                    c.Length = 1
                ElseIf args(0).ToLowerInvariant() = "max" Then
                    c.Length = -1
                Else
                    c.Length = CInt(Val(args(0)))
                End If
            Case "text" : c.Length = 2147483647
            Case "ntext" : c.Length = 1073741823
            Case "image" : c.Length = 2147483647
            Case "decimal", "numeric"
                c.Precision = If(args.Count > 0, CInt(Val(args(0))), 18)
                c.Scale = If(args.Count > 1, CInt(Val(args(1))), 0)
            Case "money" : c.Precision = 19 : c.Scale = 4
            Case "smallmoney" : c.Precision = 10 : c.Scale = 4
            Case "int" : c.Precision = 10
            Case "bigint" : c.Precision = 19
            Case "smallint" : c.Precision = 5
            Case "tinyint" : c.Precision = 3
            Case "float" : c.Precision = 53
            Case "real" : c.Precision = 24
        End Select
    End Sub

    ''' <summary>The declared type of a SQLite column: the T-SQL type, with "_real" where SQLite must
    ''' keep REAL affinity (money/decimal), so that SqliteDataReader.GetDataTypeName gives it back.</summary>
    Public Function SqliteDecl(ByVal c As ColumnMeta) As String
        Dim s = c.TypeName & If(IsRealType(c.TypeName), "_real", "")
        Select Case c.TypeName
            Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary"
                s &= "_" & If(c.Length < 0, "max", c.Length.ToString())
            Case "decimal", "numeric"
                s &= "_" & c.Precision & "_" & c.Scale
        End Select
        Return s
    End Function

    Private ReadOnly DeclRx As New Regex("^([a-z]+?)(?:_real)?(?:_(max|\d+)(?:_(\d+))?)?$")

    ''' <summary>Result column type from a SQLite declared type (Nothing when it is not ours).</summary>
    Public Function FromDecl(ByVal decl As String) As ResultColumn
        If String.IsNullOrEmpty(decl) Then Return Nothing
        Dim m = DeclRx.Match(decl)
        If Not m.Success Then Return Nothing
        Dim t = m.Groups(1).Value.ToLowerInvariant()
        Dim rc As New ResultColumn("", t)
        Select Case t
            Case "int", "bigint", "bit", "float", "money", "datetime", "nvarchar", "varchar", "nchar", "char", "varbinary", "binary"
            ' A smallint or tinyint column is reported as int in this stub, unlike SQL Server,
            ' which reports the column's own type in a result set's column metadata.
            Case "smallint", "tinyint" : rc.TypeName = "int"
            Case "real" : rc.TypeName = "float"
            Case "smallmoney" : rc.TypeName = "money"
            Case "decimal", "numeric" : rc.TypeName = "decimal"
            ' Smalldatetime, date and datetime2 columns all come back as datetime here, while SQL
            ' Server reports each of them with its own type.
            Case "smalldatetime", "date", "datetime2" : rc.TypeName = "datetime"
            Case "ntext" : rc.TypeName = "nvarchar" : rc.Length = -1
            Case "text" : rc.TypeName = "varchar" : rc.Length = -1
            Case "image" : rc.TypeName = "varbinary" : rc.Length = -1
            ' A uniqueidentifier column is reported here as a 36-character nvarchar, whereas SQL
            ' Server returns it as uniqueidentifier.
            Case "uniqueidentifier" : rc.TypeName = "nvarchar" : rc.Length = 36
            Case Else : Return Nothing
        End Select
        If m.Groups(2).Success Then
            If m.Groups(2).Value.ToLowerInvariant() = "max" Then
                rc.Length = -1
            ElseIf rc.TypeName = "decimal" Then
                rc.Precision = CInt(m.Groups(2).Value)
                rc.Scale = If(m.Groups(3).Success, CInt(m.Groups(3).Value), 0)
            Else
                rc.Length = CInt(m.Groups(2).Value)
            End If
        End If
        If rc.TypeName = "decimal" AndAlso rc.Precision = 0 Then rc.Precision = 18
        If rc.TypeName = "money" Then rc.Precision = 19 : rc.Scale = 4
        If (rc.TypeName.EndsWith("char") OrElse rc.TypeName.EndsWith("binary")) AndAlso rc.Length = 0 Then rc.Length = 1
        Return rc
    End Function

    ''' <summary>SQL Server's stored form of a default: DEFAULT 0 / (0) -> ((0)), getdate() -> (getdate()), 'x' -> ('x').</summary>
    Public Function NormalizeDefault(ByVal expr As String) As String
        Dim e = StripParens(expr.Trim())
        If Regex.IsMatch(e, "^[-+]?\d+(\.\d+)?$") Then Return "((" & e & "))"
        If Regex.IsMatch(e, "^getdate\s*\(\s*\)$", RegexOptions.IgnoreCase) Then Return "(getdate())"
        Return "(" & e & ")"
    End Function

    Public Function StripParens(ByVal e As String) As String
        Do While e.StartsWith("(") AndAlso e.EndsWith(")") AndAlso OuterParensMatch(e)
            e = e.Substring(1, e.Length - 2).Trim()
        Loop
        Return e
    End Function

    Private Function OuterParensMatch(ByVal e As String) As Boolean
        Dim depth = 0, inStr = False
        For i = 0 To e.Length - 1
            Dim ch = e(i)
            If ch = "'"c Then inStr = Not inStr
            If inStr Then Continue For
            If ch = "("c Then depth += 1
            If ch = ")"c Then
                depth -= 1
                If depth = 0 AndAlso i < e.Length - 1 Then Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>The SQLite DEFAULT clause for a SQL Server default text ("" when SQLite can't hold it).</summary>
    Public Function SqliteDefault(ByVal deftext As String) As String
        If deftext = "" Then Return ""
        Dim e = StripParens(deftext)
        If Regex.IsMatch(e, "^[-+]?\d+(\.\d+)?$") Then Return " DEFAULT (" & e & ")"
        If Regex.IsMatch(e, "^getdate\s*\(\s*\)$", RegexOptions.IgnoreCase) Then Return " DEFAULT (strftime('%Y-%m-%d %H:%M:%f','now','localtime'))"
        Dim m = Regex.Match(e, "^N?('([^']|'')*')$", RegexOptions.IgnoreCase)
        If m.Success Then Return " DEFAULT (" & m.Groups(1).Value & ")"
        Return ""
    End Function

    Public Function Q(ByVal name As String) As String
        If name.Contains("]") Then Return """" & name.Replace("""", """""") & """"
        Return "[" & name & "]"
    End Function
End Module

''' <summary>One database's SQL Server metadata, loaded from and saved to its SQLite file.</summary>
Public Class DbMeta
    Public Tables As New List(Of TableMeta)
    Public Procs As New List(Of ProcMeta)
    Public NextId As Integer = 1077578877
    ''' <summary>Changes with every save, so sessions know when their catalog views are stale.</summary>
    Public Version As Integer
    Private Shared VersionSeq As Integer
    Private Shared ReadOnly Rnd As New Random()

    Public Function FindTable(ByVal n As String) As TableMeta
        For Each t In Tables
            If String.Equals(t.Name, n, StringComparison.OrdinalIgnoreCase) Then Return t
        Next
        Return Nothing
    End Function

    Public Function FindProc(ByVal n As String) As ProcMeta
        For Each p In Procs
            If String.Equals(p.Name, n, StringComparison.OrdinalIgnoreCase) Then Return p
        Next
        Return Nothing
    End Function

    Public Function NewId() As Integer
        NextId += 16 + Rnd.Next(1000)
        Return NextId
    End Function

    ''' <summary>True when an object (table, procedure, constraint) has this name in the database.</summary>
    Public Function ObjectExists(ByVal n As String) As Boolean
        If FindTable(n) IsNot Nothing OrElse FindProc(n) IsNot Nothing Then Return True
        For Each t In Tables
            If String.Equals(t.PkName, n, StringComparison.OrdinalIgnoreCase) Then Return True
            For Each c In t.Columns
                If String.Equals(c.DefaultName, n, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
        Next
        Return False
    End Function

    Public Shared Function HexTail(ByVal n As Integer) As String
        Dim sb As New StringBuilder()
        For i = 1 To n : sb.Append("0123456789ABCDEF"(Rnd.Next(16))) : Next
        Return sb.ToString()
    End Function

    Public Shared Function Left(ByVal s As String, ByVal n As Integer) As String
        Return If(s.Length > n, s.Substring(0, n), s)
    End Function

    Public Function NewDefaultName(ByVal table As String, ByVal col As String) As String
        Return "DF__" & Left(table, 9) & "__" & Left(col, 5) & "__" & HexTail(8)
    End Function

    Public Function NewPkName(ByVal table As String) As String
        Return "PK__" & Left(table, 8) & "__" & HexTail(16)
    End Function

    Public Shared Sub EnsureTables(ByVal cn As SqliteConnection, ByVal schema As String)
        Exec(cn, "CREATE TABLE IF NOT EXISTS " & schema & ".__tables (name TEXT, id INTEGER, pkname TEXT, pkcols TEXT);" &
             "CREATE TABLE IF NOT EXISTS " & schema & ".__columns (tbl TEXT, ord INTEGER, name TEXT, type TEXT, len INTEGER, prec INTEGER, scale INTEGER, nullable INTEGER, ident INTEGER, seed INTEGER, incr INTEGER, deftext TEXT, defname TEXT);" &
             "CREATE TABLE IF NOT EXISTS " & schema & ".__procedures (name TEXT, id INTEGER, text TEXT, params TEXT);")
    End Sub

    Public Shared Sub Exec(ByVal cn As SqliteConnection, ByVal sql As String, ParamArray ps As Object())
        Using cmd = cn.CreateCommand()
            cmd.CommandText = sql
            For i = 0 To ps.Length - 1
                cmd.Parameters.AddWithValue("$p" & i, If(ps(i), DBNull.Value))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function Load(ByVal cn As SqliteConnection, ByVal schema As String) As DbMeta
        EnsureTables(cn, schema)
        VersionSeq += 1
        Dim m As New DbMeta With {.Version = VersionSeq}
        Using cmd = cn.CreateCommand()
            cmd.CommandText = "SELECT name, id, pkname, pkcols FROM " & schema & ".__tables ORDER BY rowid"
            Using r = cmd.ExecuteReader()
                Do While r.Read()
                    Dim t As New TableMeta With {.Name = r.GetString(0), .Id = r.GetInt32(1), .PkName = If(r.IsDBNull(2), "", r.GetString(2))}
                    If Not r.IsDBNull(3) AndAlso r.GetString(3) <> "" Then t.PkColumns.AddRange(r.GetString(3).Split(ChrW(1)))
                    m.Tables.Add(t)
                    m.NextId = Math.Max(m.NextId, t.Id)
                Loop
            End Using
            cmd.CommandText = "SELECT tbl, name, type, len, prec, scale, nullable, ident, seed, incr, deftext, defname FROM " & schema & ".__columns ORDER BY tbl, ord"
            Using r = cmd.ExecuteReader()
                Do While r.Read()
                    Dim t = m.FindTable(r.GetString(0))
                    If t Is Nothing Then Continue Do
                    t.Columns.Add(New ColumnMeta With {.Name = r.GetString(1), .TypeName = r.GetString(2), .Length = r.GetInt32(3),
                        .Precision = r.GetInt32(4), .Scale = r.GetInt32(5), .Nullable = r.GetInt32(6) <> 0, .Identity = r.GetInt32(7) <> 0,
                        .Seed = r.GetInt64(8), .Incr = r.GetInt64(9), .DefaultText = r.GetString(10), .DefaultName = r.GetString(11)})
                Loop
            End Using
            cmd.CommandText = "SELECT name, id, text, params FROM " & schema & ".__procedures ORDER BY rowid"
            Using r = cmd.ExecuteReader()
                Do While r.Read()
                    Dim p As New ProcMeta With {.Name = r.GetString(0), .Id = r.GetInt32(1), .Text = r.GetString(2)}
                    For Each s In r.GetString(3).Split(New Char() {ChrW(2)}, StringSplitOptions.RemoveEmptyEntries)
                        Dim f = s.Split(ChrW(1))
                        p.Params.Add(New ColumnMeta With {.Name = f(0), .TypeName = f(1), .Length = CInt(f(2))})
                    Next
                    m.Procs.Add(p)
                    m.NextId = Math.Max(m.NextId, p.Id)
                Loop
            End Using
        End Using
        Return m
    End Function

    Public Sub Save(ByVal cn As SqliteConnection, ByVal schema As String)
        VersionSeq += 1 : Version = VersionSeq
        InTx(cn, Sub()
            Exec(cn, "DELETE FROM " & schema & ".__tables; DELETE FROM " & schema & ".__columns; DELETE FROM " & schema & ".__procedures;")
            For Each t In Tables
                Exec(cn, "INSERT INTO " & schema & ".__tables VALUES ($p0,$p1,$p2,$p3)", t.Name, t.Id, t.PkName, String.Join(ChrW(1), t.PkColumns))
                For i = 0 To t.Columns.Count - 1
                    Dim c = t.Columns(i)
                    Exec(cn, "INSERT INTO " & schema & ".__columns VALUES ($p0,$p1,$p2,$p3,$p4,$p5,$p6,$p7,$p8,$p9,$p10,$p11,$p12)",
                         t.Name, i + 1, c.Name, c.TypeName, c.Length, c.Precision, c.Scale, If(c.Nullable, 1, 0), If(c.Identity, 1, 0), c.Seed, c.Incr, c.DefaultText, c.DefaultName)
                Next
            Next
            For Each p In Procs
                Dim ps As New StringBuilder()
                For Each a In p.Params : ps.Append(a.Name & ChrW(1) & a.TypeName & ChrW(1) & a.Length & ChrW(2)) : Next
                Exec(cn, "INSERT INTO " & schema & ".__procedures VALUES ($p0,$p1,$p2,$p3)", p.Name, p.Id, p.Text, ps.ToString())
            Next
        End Sub)
    End Sub

    ''' <summary>CREATE TABLE text for SQLite from the table's metadata.</summary>
    Public Shared Function CreateSql(ByVal t As TableMeta, ByVal sqliteName As String) As String
        Dim sb As New StringBuilder("CREATE TABLE " & Q(sqliteName) & " (")
        For i = 0 To t.Columns.Count - 1
            Dim c = t.Columns(i)
            If i > 0 Then sb.Append(", ")
            sb.Append(Q(c.Name) & " " & SqliteDecl(c))
            If Not c.Nullable AndAlso Not c.Identity Then sb.Append(" NOT NULL")
            sb.Append(SqliteDefault(c.DefaultText))
            If c.IsChar Then sb.Append(" COLLATE TSQL")
            If IsDateType(c.TypeName) Then sb.Append(" COLLATE TSQLDT")
        Next
        If t.PkColumns.Count > 0 Then
            sb.Append(", PRIMARY KEY (")
            For i = 0 To t.PkColumns.Count - 1
                If i > 0 Then sb.Append(", ")
                sb.Append(Q(t.PkColumns(i)))
            Next
            sb.Append(")")
        End If
        sb.Append(")")
        Return sb.ToString()
    End Function

    ''' <summary>The identity column's trigger: a row inserted without a value gets max + increment (seed first).</summary>
    Public Shared Function IdentityTriggerSql(ByVal t As TableMeta, ByVal sqliteName As String) As String
        For Each c In t.Columns
            If c.Identity Then
                ' The new identity value is the column's current maximum plus the increment, or
                ' the seed on an empty table, so values freed by deleting the highest rows are
                ' handed out again. For example, with seed 1 and increment 1, rows 1, 2 and 3, and
                ' row 3 deleted, the next insert gets 3 here. SQL Server keeps a separate identity
                ' counter and would give 4.
                Return "CREATE TRIGGER " & Q("__id_" & sqliteName) & " AFTER INSERT ON " & Q(sqliteName) & " WHEN NEW." & Q(c.Name) & " IS NULL BEGIN " &
                    "UPDATE " & Q(sqliteName) & " SET " & Q(c.Name) & " = (SELECT COALESCE(MAX(" & Q(c.Name) & "), " & (c.Seed - c.Incr) & ") + " & c.Incr &
                    " FROM " & Q(sqliteName) & ") WHERE rowid = NEW.rowid; END"
            End If
        Next
        Return ""
    End Function

    Public Shared Sub CreatePhysical(ByVal cn As SqliteConnection, ByVal t As TableMeta)
        Exec(cn, CreateSql(t, t.Name))
        Dim trg = IdentityTriggerSql(t, t.Name)
        If trg <> "" Then Exec(cn, trg)
    End Sub

    ''' <summary>Rebuilds table oldName (in the main schema) as newT; sources maps each new column to an
    ''' SQLite expression over the old table (missing = default / identity).</summary>
    Public Shared Sub Rebuild(ByVal cn As SqliteConnection, ByVal oldName As String, ByVal newT As TableMeta, ByVal sources As Dictionary(Of String, String))
        Dim tmp = "__rebuild_" & newT.Id
        InTx(cn, Sub()
            Exec(cn, "DROP TABLE IF EXISTS " & Q(tmp))
            Exec(cn, CreateSql(newT, tmp))
            Dim trg = IdentityTriggerSql(newT, tmp)
            If trg <> "" Then Exec(cn, trg)
            Dim cols As New List(Of String), exprs As New List(Of String)
            For Each c In newT.Columns
                If sources.ContainsKey(c.Name) Then
                    cols.Add(Q(c.Name)) : exprs.Add(sources(c.Name))
                End If
            Next
            If cols.Count > 0 Then
                Exec(cn, "INSERT INTO " & Q(tmp) & " (" & String.Join(", ", cols) & ") SELECT " & String.Join(", ", exprs) & " FROM " & Q(oldName) & " ORDER BY rowid")
            Else
                Exec(cn, "INSERT INTO " & Q(tmp) & " DEFAULT VALUES")
                Exec(cn, "DELETE FROM " & Q(tmp))
            End If
            Exec(cn, "DROP TABLE " & Q(oldName))
            If trg <> "" Then Exec(cn, "DROP TRIGGER " & Q("__id_" & tmp))
            Exec(cn, "ALTER TABLE " & Q(tmp) & " RENAME TO " & Q(newT.Name))
            trg = IdentityTriggerSql(newT, newT.Name)
            If trg <> "" Then Exec(cn, trg)
        End Sub)
    End Sub

    ''' <summary>Runs work in one SQLite transaction (rolled back when it fails).</summary>
    Public Shared Sub InTx(ByVal cn As SqliteConnection, ByVal work As Action)
        Exec(cn, "BEGIN")
        Try
            work()
            Exec(cn, "COMMIT")
        Catch
            Try : Exec(cn, "ROLLBACK") : Catch : End Try
            Throw
        End Try
    End Sub
End Class

''' <summary>The catalog views of the current database, filled into TEMP tables before a statement reads them.</summary>
Public Module CatalogViews
    Public ReadOnly Names As String() = {"__is_tables", "__is_columns", "__is_table_constraints", "__is_constraint_column_usage", "__sysobjects", "__syscolumns", "__systypes"}

    Private Function N128(ByVal ParamArray cols As String()) As String
        Dim parts As New List(Of String)
        For Each c In cols
            If c.Contains(" ") Then parts.Add(c) Else parts.Add("[" & c & "] nvarchar_128 COLLATE TSQL")
        Next
        Return String.Join(", ", parts)
    End Function

    Private Function Ddl(ByVal name As String) As String
        Select Case name
            Case "__is_tables" : Return N128("TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE varchar_10 COLLATE TSQL")
            Case "__is_columns"
                Return N128("TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME", "ORDINAL_POSITION int", "COLUMN_DEFAULT nvarchar_4000 COLLATE TSQL",
                    "IS_NULLABLE varchar_3 COLLATE TSQL", "DATA_TYPE", "CHARACTER_MAXIMUM_LENGTH int", "CHARACTER_OCTET_LENGTH int", "NUMERIC_PRECISION tinyint",
                    "NUMERIC_PRECISION_RADIX smallint", "NUMERIC_SCALE int", "DATETIME_PRECISION smallint", "CHARACTER_SET_CATALOG", "CHARACTER_SET_SCHEMA",
                    "CHARACTER_SET_NAME", "COLLATION_CATALOG", "COLLATION_SCHEMA", "COLLATION_NAME", "DOMAIN_CATALOG", "DOMAIN_SCHEMA", "DOMAIN_NAME")
            Case "__is_table_constraints"
                Return N128("CONSTRAINT_CATALOG", "CONSTRAINT_SCHEMA", "CONSTRAINT_NAME", "TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME",
                    "CONSTRAINT_TYPE varchar_11 COLLATE TSQL", "IS_DEFERRABLE varchar_2 COLLATE TSQL", "INITIALLY_DEFERRED varchar_2 COLLATE TSQL")
            Case "__is_constraint_column_usage"
                Return N128("TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME", "CONSTRAINT_CATALOG", "CONSTRAINT_SCHEMA", "CONSTRAINT_NAME")
            Case "__sysobjects"
                Return N128("name") & ", id int, xtype char_2 COLLATE TSQL, uid smallint, parent_obj int, crdate datetime, type char_2 COLLATE TSQL"
            Case "__syscolumns"
                Return N128("name") & ", id int, xtype tinyint, length smallint, colid smallint, isnullable int, type tinyint, prec smallint, scale int"
            Case "__systypes"
                Return N128("name") & ", xtype tinyint, length smallint, prec smallint, scale int, type tinyint"
        End Select
        Return ""
    End Function

    Private Function Len(ByVal c As ColumnMeta) As Integer
        Select Case c.TypeName
            Case "nvarchar", "nchar" : Return If(c.Length < 0, -1, c.Length * 2)
            Case "char", "varchar", "binary", "varbinary" : Return c.Length
            Case "int", "real", "smallmoney", "smalldatetime" : Return 4
            Case "bigint", "float", "money", "datetime" : Return 8
            Case "smallint" : Return 2
            Case "tinyint", "bit" : Return 1
            ' Every decimal or numeric column reports 9 bytes here, whereas SQL Server's storage
            ' size follows the precision: 5, 9, 13 or 17 bytes.
            Case "decimal", "numeric" : Return 9
        End Select
        Return 16
    End Function

    Public Sub Refresh(ByVal cn As SqliteConnection, ByVal needed As IEnumerable(Of String), ByVal m As DbMeta, ByVal dbName As String)
        DbMeta.InTx(cn, Sub()
            For Each name In needed
                DbMeta.Exec(cn, "DROP TABLE IF EXISTS temp." & name)
                DbMeta.Exec(cn, "CREATE TEMP TABLE " & name & " (" & Ddl(name) & ")")
                Dim rows As New List(Of Object())
                Dim tables = If(m Is Nothing, New List(Of TableMeta), m.Tables.OrderBy(Function(x) x.Name, Comparer(Of String).Create(AddressOf CompareText)).ToList())
                Select Case name
                    Case "__is_tables"
                        For Each t In tables : rows.Add({dbName, "dbo", t.Name, "BASE TABLE"}) : Next
                    Case "__is_columns"
                        For Each t In tables
                            For i = 0 To t.Columns.Count - 1
                                Dim c = t.Columns(i)
                                Dim isNum = Not c.IsChar AndAlso Not IsDateType(c.TypeName) AndAlso c.TypeName <> "bit" AndAlso c.Precision > 0
                                ' Date and datetime2 columns get a DATETIME_PRECISION of 3 here,
                                ' whereas SQL Server gives 0 for date and the declared precision
                                ' (7 by default) for datetime2. An ntext column keeps a
                                ' CHARACTER_OCTET_LENGTH of 1073741823 rather than SQL Server's
                                ' 2147483646. The character set and collation are fixed values,
                                ' not taken from the server's or the column's collation.
                                rows.Add({dbName, "dbo", t.Name, c.Name, i + 1, If(c.DefaultText = "", DBNull.Value, CObj(c.DefaultText)), If(c.Nullable, "YES", "NO"), c.TypeName,
                                    If(c.IsChar OrElse c.TypeName.EndsWith("binary") OrElse c.TypeName = "image", CObj(c.Length), DBNull.Value),
                                    If(c.IsChar OrElse c.TypeName.EndsWith("binary") OrElse c.TypeName = "image", CObj(If(c.TypeName.StartsWith("n") AndAlso c.Length > 0 AndAlso c.Length < 1073741823, c.Length * 2, c.Length)), DBNull.Value),
                                    If(isNum, CObj(c.Precision), DBNull.Value),
                                    If(isNum, CObj(If(c.TypeName = "float" OrElse c.TypeName = "real", 2, 10)), DBNull.Value),
                                    If(isNum AndAlso c.TypeName <> "float" AndAlso c.TypeName <> "real", CObj(c.Scale), DBNull.Value),
                                    If(IsDateType(c.TypeName), CObj(If(c.TypeName = "smalldatetime", 0, 3)), DBNull.Value),
                                    DBNull.Value, DBNull.Value, If(c.IsChar, CObj(If(c.TypeName.StartsWith("n"), "UNICODE", "iso_1")), DBNull.Value),
                                    DBNull.Value, DBNull.Value, If(c.IsChar, CObj("SQL_Latin1_General_CP1_CI_AS"), DBNull.Value), DBNull.Value, DBNull.Value, DBNull.Value})
                            Next
                        Next
                    Case "__is_table_constraints"
                        For Each t In tables
                            If t.PkName <> "" Then rows.Add({dbName, "dbo", t.PkName, dbName, "dbo", t.Name, "PRIMARY KEY", "NO", "NO"})
                        Next
                    Case "__is_constraint_column_usage"
                        For Each t In tables
                            For Each pc In t.PkColumns : rows.Add({dbName, "dbo", t.Name, pc, dbName, "dbo", t.PkName}) : Next
                        Next
                    Case "__sysobjects"
                        If m IsNot Nothing Then
                            For Each t In m.Tables
                                ' Every object gets the same fixed crdate, unlike SQL Server,
                                ' where crdate is the object's creation time. Named default
                                ' constraints are also left out of this list, though SQL Server's
                                ' sysobjects holds them with xtype D.
                                rows.Add({t.Name, t.Id, "U", 1, 0, "2000-01-01 00:00:00.000", "U"})
                                If t.PkName <> "" Then rows.Add({t.PkName, t.Id + 1, "PK", 1, t.Id, "2000-01-01 00:00:00.000", "K"})
                            Next
                            For Each p In m.Procs
                                rows.Add({p.Name, p.Id, "P", 1, 0, "2000-01-01 00:00:00.000", "P"})
                            Next
                        End If
                    Case "__syscolumns"
                        If m IsNot Nothing Then
                            For Each t In m.Tables
                                For i = 0 To t.Columns.Count - 1
                                    Dim c = t.Columns(i)
                                    rows.Add({c.Name, t.Id, TypeCode(c.TypeName), Len(c), i + 1, If(c.Nullable, 1, 0), TypeCode(c.TypeName), c.Precision, c.Scale})
                                Next
                            Next
                            For Each p In m.Procs
                                For i = 0 To p.Params.Count - 1
                                    Dim c = p.Params(i)
                                    rows.Add({c.Name, p.Id, TypeCode(c.TypeName), Len(c), i + 1, 1, TypeCode(c.TypeName), c.Precision, c.Scale})
                                Next
                            Next
                        End If
                    Case "__systypes"
                        ' Only the types in AllTypes are listed, while SQL Server's systypes also
                        ' holds others such as sysname, xml, timestamp and sql_variant.
                        For Each tn In AllTypes
                            Dim c As New ColumnMeta With {.TypeName = tn, .Length = 8000}
                            Normalize(c, New List(Of String))
                            rows.Add({tn, TypeCode(tn), Len(c), c.Precision, c.Scale, TypeCode(tn)})
                        Next
                End Select
                If rows.Count > 0 Then
                    Dim n = rows(0).Length
                    Dim ps = String.Join(",", Enumerable.Range(0, n).Select(Function(k) "$p" & k))
                    Using cmd = cn.CreateCommand()
                        cmd.CommandText = "INSERT INTO temp." & name & " VALUES (" & ps & ")"
                        For k = 0 To n - 1 : cmd.Parameters.Add(New SqliteParameter("$p" & k, DBNull.Value)) : Next
                        For Each r In rows
                            For k = 0 To n - 1 : cmd.Parameters(k).Value = If(r(k), DBNull.Value) : Next
                            cmd.ExecuteNonQuery()
                        Next
                    End Using
                End If
            Next
        End Sub)
    End Sub
End Module
