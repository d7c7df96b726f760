' SQL Server stand-in (not Microsoft SQL Server): table layout changes, stored procedures, system
' procedures (sp_attach_db, sp_detach_db, sp_rename, linked servers, sp_helptext), CREATE DATABASE,
' DBCC SHRINKFILE and BACKUP DATABASE, carried out on SQLite files and the stored metadata.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Partial Public Class SqlSession

    Private Function RequireMeta() As DbMeta
        Dim m = Meta
        If m Is Nothing Then Throw New SqlServerError(262, "CREATE TABLE permission denied in database 'master'.", 14)
        Return m
    End Function

    Private Sub SaveMeta()
        Meta.Save(_cn, "main")
    End Sub

    Private Function FragText(ByVal f As TSqlFragment) As String
        Dim sb As New StringBuilder()
        For i = f.FirstTokenIndex To f.LastTokenIndex
            Dim t = _tokens(i)
            If t.TokenType = TSqlTokenType.SingleLineComment OrElse t.TokenType = TSqlTokenType.MultilineComment Then Continue For
            sb.Append(t.Text)
        Next
        Return sb.ToString().Trim()
    End Function

    Private Function GetTable(ByVal son As SchemaObjectName) As TableMeta
        Dim t = RequireMeta().FindTable(son.BaseIdentifier.Value)
        If t Is Nothing Then Throw New SqlServerError(4902, "Cannot find the object """ & son.BaseIdentifier.Value & """ because it does not exist or you do not have permissions.")
        Return t
    End Function

    Private Sub CheckName(ByVal m As DbMeta, ByVal name As String, ByVal taken As HashSet(Of String))
        If m.ObjectExists(name) OrElse Not taken.Add(name) Then Throw New SqlServerError(2714, "There is already an object named '" & name & "' in the database.")
    End Sub

    Private Function TableHasRows(ByVal t As TableMeta) As Boolean
        Using cmd = _cn.CreateCommand()
            cmd.CommandText = "SELECT EXISTS (SELECT 1 FROM " & Q(t.Name) & ")"
            Return CLng(cmd.ExecuteScalar()) <> 0
        End Using
    End Function

    ''' <summary>A column definition (type, identity, default, nullability, column PRIMARY KEY).</summary>
    Private Function ColumnFromDef(ByVal cd As ColumnDefinition, ByVal t As TableMeta, ByVal m As DbMeta, ByVal taken As HashSet(Of String)) As ColumnMeta
        If cd.DataType Is Nothing Then Throw New SqlServerError(102, "Incorrect syntax near '" & cd.ColumnIdentifier.Value & "'.", 15)
        Dim c = TypedColumn(cd.ColumnIdentifier.Value, cd.DataType)
        Dim explicitNull As Boolean? = Nothing
        If cd.IdentityOptions IsNot Nothing Then
            If t.Columns.Any(Function(x) x.Identity) Then Throw New SqlServerError(2744, "Multiple identity columns specified for table '" & t.Name & "'. Only one identity column per table is allowed.")
            c.Identity = True
            If cd.IdentityOptions.IdentitySeed IsNot Nothing Then c.Seed = CLng(Val(StripParens(FragText(cd.IdentityOptions.IdentitySeed))))
            If cd.IdentityOptions.IdentityIncrement IsNot Nothing Then c.Incr = CLng(Val(StripParens(FragText(cd.IdentityOptions.IdentityIncrement))))
        End If
        If cd.DefaultConstraint IsNot Nothing Then SetDefault(c, t, cd.DefaultConstraint, m, taken)
        For Each k In cd.Constraints
            If TypeOf k Is NullableConstraintDefinition Then explicitNull = DirectCast(k, NullableConstraintDefinition).Nullable
            If TypeOf k Is DefaultConstraintDefinition Then SetDefault(c, t, DirectCast(k, DefaultConstraintDefinition), m, taken)
            Dim u = TryCast(k, UniqueConstraintDefinition)
            If u IsNot Nothing AndAlso u.IsPrimaryKey Then
                If t.PkColumns.Count > 0 Then Throw New SqlServerError(1779, "Table '" & t.Name & "' already has a primary key defined on it.")
                If u.Columns IsNot Nothing AndAlso u.Columns.Count > 0 Then
                    For Each uc In u.Columns : t.PkColumns.Add(uc.Column.MultiPartIdentifier.Identifiers.Last().Value) : Next
                Else
                    t.PkColumns.Add(c.Name)
                End If
                t.PkName = If(u.ConstraintIdentifier IsNot Nothing, u.ConstraintIdentifier.Value, m.NewPkName(t.Name))
                CheckName(m, t.PkName, taken)
            End If
        Next
        If explicitNull.HasValue Then
            c.Nullable = explicitNull.Value
        Else
            c.Nullable = Not c.Identity AndAlso Not t.PkColumns.Any(Function(p) String.Equals(p, c.Name, StringComparison.OrdinalIgnoreCase))
        End If
        Return c
    End Function

    ''' <summary>A column (or parameter) of a declared type, with SQL Server's length/precision defaults.</summary>
    Private Shared Function TypedColumn(ByVal name As String, ByVal dt As DataTypeReference, Optional ByVal c As ColumnMeta = Nothing) As ColumnMeta
        If c Is Nothing Then c = New ColumnMeta With {.Name = name}
        c.TypeName = dt.Name.BaseIdentifier.Value.ToLowerInvariant()
        c.Length = 0 : c.Precision = 0 : c.Scale = 0
        Dim args As New List(Of String)
        Dim pdt = TryCast(dt, ParameterizedDataTypeReference)
        If pdt IsNot Nothing Then
            For Each l In pdt.Parameters : args.Add(If(TypeOf l Is MaxLiteral, "max", l.Value)) : Next
        End If
        TypeInfo.Normalize(c, args)
        Return c
    End Function

    Private Sub SetDefault(ByVal c As ColumnMeta, ByVal t As TableMeta, ByVal d As DefaultConstraintDefinition, ByVal m As DbMeta, ByVal taken As HashSet(Of String))
        If c.DefaultText <> "" Then Throw New SqlServerError(1781, "Column already has a DEFAULT bound to it.")
        c.DefaultText = NormalizeDefault(FragText(d.Expression))
        c.DefaultName = If(d.ConstraintIdentifier IsNot Nothing, d.ConstraintIdentifier.Value, m.NewDefaultName(t.Name, c.Name))
        CheckName(m, c.DefaultName, taken)
    End Sub

    Private Sub ApplyTableConstraints(ByVal defs As IList(Of ConstraintDefinition), ByVal t As TableMeta, ByVal m As DbMeta, ByVal taken As HashSet(Of String))
        For Each k In defs
            Dim d = TryCast(k, DefaultConstraintDefinition)
            If d IsNot Nothing AndAlso d.Column IsNot Nothing Then
                Dim c = t.FindColumn(d.Column.Value)
                If c Is Nothing Then Throw New SqlServerError(1752, "Column '" & d.Column.Value & "' in table '" & t.Name & "' is invalid for creating a default constraint.")
                SetDefault(c, t, d, m, taken)
            End If
            Dim u = TryCast(k, UniqueConstraintDefinition)
            If u IsNot Nothing AndAlso u.IsPrimaryKey Then
                If t.PkColumns.Count > 0 Then Throw New SqlServerError(1779, "Table '" & t.Name & "' already has a primary key defined on it.")
                For Each uc In u.Columns : t.PkColumns.Add(uc.Column.MultiPartIdentifier.Identifiers.Last().Value) : Next
                t.PkName = If(u.ConstraintIdentifier IsNot Nothing, u.ConstraintIdentifier.Value, m.NewPkName(t.Name))
                CheckName(m, t.PkName, taken)
                For Each p In t.PkColumns
                    Dim c = t.FindColumn(p)
                    If c IsNot Nothing Then c.Nullable = False
                Next
            End If
        Next
    End Sub

    Private Sub CreateTable(ByVal st As CreateTableStatement)
        Dim m = RequireMeta()
        Dim name = st.SchemaObjectName.BaseIdentifier.Value
        If m.ObjectExists(name) Then Throw New SqlServerError(2714, "There is already an object named '" & name & "' in the database.")
        Dim t As New TableMeta With {.Name = name, .Id = m.NewId()}
        Dim taken As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each cd In st.Definition.ColumnDefinitions
            If t.FindColumn(cd.ColumnIdentifier.Value) IsNot Nothing Then Throw New SqlServerError(2705, "Column names in each table must be unique. Column name '" & cd.ColumnIdentifier.Value & "' in table '" & name & "' is specified more than once.")
            t.Columns.Add(ColumnFromDef(cd, t, m, taken))
        Next
        ApplyTableConstraints(st.Definition.TableConstraints, t, m, taken)
        DbMeta.InTx(_cn, Sub() DbMeta.CreatePhysical(_cn, t))
        m.Tables.Add(t)
        SaveMeta()
    End Sub

    Private Sub Replace(ByVal m As DbMeta, ByVal oldT As TableMeta, ByVal newT As TableMeta, ByVal sources As Dictionary(Of String, String))
        DbMeta.Rebuild(_cn, oldT.Name, newT, sources)
        m.Tables(m.Tables.IndexOf(oldT)) = newT
        SaveMeta()
    End Sub

    Private Shared Function SameSources(ByVal t As TableMeta) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each c In t.Columns : d(c.Name) = Q(c.Name) : Next
        Return d
    End Function

    Private Sub AlterAdd(ByVal st As AlterTableAddTableElementStatement)
        Dim m = RequireMeta()
        Dim t = GetTable(st.SchemaObjectName)
        Dim nt = t.Clone()
        Dim sources = SameSources(t)
        Dim taken As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim hasRows As Boolean? = Nothing
        For Each cd In st.Definition.ColumnDefinitions
            If nt.FindColumn(cd.ColumnIdentifier.Value) IsNot Nothing Then Throw New SqlServerError(2705, "Column names in each table must be unique. Column name '" & cd.ColumnIdentifier.Value & "' in table '" & t.Name & "' is specified more than once.")
            Dim c = ColumnFromDef(cd, nt, m, taken)
            If Not c.Nullable AndAlso c.DefaultText = "" AndAlso Not c.Identity Then
                If Not hasRows.HasValue Then hasRows = TableHasRows(t)
                If hasRows.Value Then Throw New SqlServerError(4901, "ALTER TABLE only allows columns to be added that can contain nulls, or have a DEFAULT definition specified, or the column being added is an identity or timestamp column, or alternatively if none of the previous conditions are satisfied the table must be empty to allow addition of this column. Column '" & c.Name & "' cannot be added to non-empty table '" & t.Name & "' because it does not satisfy these conditions.")
            End If
            nt.Columns.Add(c)
            If c.Nullable AndAlso Not c.Identity Then sources(c.Name) = "NULL"
        Next
        ApplyTableConstraints(st.Definition.TableConstraints, nt, m, taken)
        Replace(m, t, nt, sources)
    End Sub

    Private Sub AlterDrop(ByVal st As AlterTableDropTableElementStatement)
        Dim m = RequireMeta()
        Dim t = GetTable(st.SchemaObjectName)
        Dim nt = t.Clone()
        Dim sources = SameSources(t)
        For Each el In st.AlterTableDropTableElements
            Dim n = el.Name.Value
            If el.TableElementType = TableElementType.Column Then
                Dim c = nt.FindColumn(n)
                If c Is Nothing Then Throw New SqlServerError(4924, "ALTER TABLE DROP COLUMN failed because column '" & n & "' does not exist in table '" & t.Name & "'.")
                Dim dep = If(c.DefaultName <> "", c.DefaultName, If(nt.PkColumns.Any(Function(p) String.Equals(p, c.Name, StringComparison.OrdinalIgnoreCase)), nt.PkName, ""))
                If dep <> "" Then Throw New SqlServerError(5074, "The object '" & dep & "' is dependent on column '" & c.Name & "'." & vbCrLf & "ALTER TABLE DROP COLUMN " & c.Name & " failed because one or more objects access this column.")
                nt.Columns.Remove(c)
                sources.Remove(c.Name)
            Else
                Dim found = False
                For Each c In nt.Columns
                    If String.Equals(c.DefaultName, n, StringComparison.OrdinalIgnoreCase) Then
                        c.DefaultName = "" : c.DefaultText = "" : found = True
                    End If
                Next
                If String.Equals(nt.PkName, n, StringComparison.OrdinalIgnoreCase) Then
                    nt.PkName = "" : nt.PkColumns.Clear() : found = True
                End If
                If Not found Then Throw New SqlServerError(3728, "'" & n & "' is not a constraint." & vbCrLf & "Could not drop constraint. See previous errors.")
            End If
        Next
        Replace(m, t, nt, sources)
    End Sub

    Private Sub AlterColumn(ByVal st As AlterTableAlterColumnStatement)
        Dim m = RequireMeta()
        Dim t = GetTable(st.SchemaObjectName)
        Dim nt = t.Clone()
        Dim c = nt.FindColumn(st.ColumnIdentifier.Value)
        If c Is Nothing Then Throw New SqlServerError(4922, "ALTER TABLE ALTER COLUMN " & st.ColumnIdentifier.Value & " failed because column '" & st.ColumnIdentifier.Value & "' does not exist in table '" & t.Name & "'.")
        If st.DataType IsNot Nothing Then
            TypedColumn(c.Name, st.DataType, c)
            Dim opt = st.AlterTableAlterColumnOption.ToString()
            c.Nullable = opt <> "NotNull"
        End If
        Replace(m, t, nt, SameSources(t))
    End Sub

    Private Sub DropTables(ByVal st As DropTableStatement)
        Dim m = RequireMeta()
        For Each o In st.Objects
            Dim t = m.FindTable(o.BaseIdentifier.Value)
            If t Is Nothing Then
                If st.IsIfExists Then Continue For
                Throw New SqlServerError(3701, "Cannot drop the table '" & o.BaseIdentifier.Value & "', because it does not exist or you do not have permission.", 11)
            End If
            DbMeta.Exec(_cn, "DROP TABLE IF EXISTS " & Q(t.Name))
            m.Tables.Remove(t)
            SaveMeta()
        Next
    End Sub

    Private Sub DropProcedures(ByVal st As DropProcedureStatement)
        Dim m = RequireMeta()
        For Each o In st.Objects
            Dim p = m.FindProc(o.BaseIdentifier.Value)
            If p Is Nothing Then
                If st.IsIfExists Then Continue For
                Throw New SqlServerError(3701, "Cannot drop the procedure '" & o.BaseIdentifier.Value & "', because it does not exist or you do not have permission.", 11)
            End If
            m.Procs.Remove(p)
            SaveMeta()
        Next
    End Sub

    ''' <summary>CREATE PROCEDURE takes the whole batch; its text is kept exactly (the body is never run).</summary>
    Private Sub CreateProcedure(ByVal sql As String)
        Dim m = RequireMeta()
        Dim p As New ProcMeta With {.Text = sql}
        Dim errors As IList(Of ParseError) = Nothing
        Dim script = TryCast(New TSql160Parser(True).Parse(New StringReader(sql), errors), TSqlScript)
        Dim cps As CreateProcedureStatement = Nothing
        If script IsNot Nothing Then
            For Each b In script.Batches
                For Each s In b.Statements
                    If TypeOf s Is CreateProcedureStatement Then cps = DirectCast(s, CreateProcedureStatement)
                Next
            Next
        End If
        If cps IsNot Nothing Then
            p.Name = cps.ProcedureReference.Name.BaseIdentifier.Value
            For Each prm In cps.Parameters : p.Params.Add(TypedColumn(prm.VariableName.Value, prm.DataType)) : Next
        Else
            Dim mm = Regex.Match(sql, "CREATE\s+PROC(?:EDURE)?\s+((?:\[[^\]]+\]|[\w@#$]+)(?:\s*\.\s*(?:\[[^\]]+\]|[\w@#$]+))*)", RegexOptions.IgnoreCase)
            p.Name = LastNamePart(mm.Groups(1).Value)
        End If
        If m.ObjectExists(p.Name) Then Throw New SqlServerError(2714, "There is already an object named '" & p.Name & "' in the database.")
        p.Id = m.NewId()
        m.Procs.Add(p)
        SaveMeta()
    End Sub

    ' ---------------- EXEC and system procedures ----------------

    Private Function ArgValue(ByVal e As ScalarExpression) As Object
        If e Is Nothing Then Return DBNull.Value
        If TypeOf e Is NullLiteral Then Return DBNull.Value
        If TypeOf e Is StringLiteral Then Return DirectCast(e, StringLiteral).Value
        If TypeOf e Is IntegerLiteral Then Return CLng(DirectCast(e, IntegerLiteral).Value)
        If TypeOf e Is Literal Then Return DirectCast(e, Literal).Value
        If TypeOf e Is VariableReference Then Return ParamValue(DirectCast(e, VariableReference).Name)
        If TypeOf e Is ColumnReferenceExpression Then Return FragText(e)
        Dim tr As New SqlTranslator(Me, _tokens, e)
        Dim r = Query(tr, "SELECT " & tr.Tx(e), Nothing)
        Return r.Rows(0)(0)
    End Function

    Private Sub RunExecute(ByVal st As ExecuteStatement, ByVal results As List(Of StatementResult))
        Dim pr = TryCast(st.ExecuteSpecification.ExecutableEntity, ExecutableProcedureReference)
        If pr Is Nothing OrElse pr.ProcedureReference Is Nothing OrElse pr.ProcedureReference.ProcedureReference Is Nothing Then
            Throw New SqlServerError(102, "Incorrect syntax near 'EXEC'.", 15)
        End If
        Dim name = pr.ProcedureReference.ProcedureReference.Name.BaseIdentifier.Value
        Dim positional As New List(Of Object)
        Dim named As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each p In pr.Parameters
            Dim v = ArgValue(p.ParameterValue)
            If p.Variable IsNot Nothing Then named(p.Variable.Name) = v Else positional.Add(v)
        Next
        RunProcedure(name, positional, named, results)
    End Sub

    Private Shared Function Arg(ByVal positional As List(Of Object), ByVal named As Dictionary(Of String, Object), ByVal i As Integer, ByVal pname As String) As Object
        If named.ContainsKey(pname) Then Return named(pname)
        If i < positional.Count Then Return positional(i)
        Return DBNull.Value
    End Function

    Private Shared Function ArgText(ByVal v As Object) As String
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
        Return CStr(v)
    End Function

    Private Sub RunProcedure(ByVal name As String, ByVal positional As List(Of Object), ByVal named As Dictionary(Of String, Object), ByVal results As List(Of StatementResult))
        Select Case name.ToLowerInvariant()
            Case "sp_attach_db"
                AttachDb(ArgText(Arg(positional, named, 0, "@dbname")), ArgText(Arg(positional, named, 1, "@filename1")), ArgText(Arg(positional, named, 2, "@filename2")))
            Case "sp_detach_db"
                DetachDb(ArgText(Arg(positional, named, 0, "@dbname")))
            Case "sp_rename"
                Rename(ArgText(Arg(positional, named, 0, "@objname")), ArgText(Arg(positional, named, 1, "@newname")))
            Case "sp_addlinkedserver"
                Dim s = ArgText(Arg(positional, named, 0, "@server"))
                If _inst.LinkedServers.Any(Function(l) String.Equals(l, s, StringComparison.OrdinalIgnoreCase)) OrElse _inst.IsNamed(s) Then
                    Throw New SqlServerError(15028, "The server '" & s & "' already exists.")
                End If
                _inst.LinkedServers.Add(s)
                _inst.SaveCatalog()
            Case "sp_addlinkedsrvlogin"
                Dim s = ArgText(Arg(positional, named, 0, "@rmtsrvname"))
                If Not _inst.IsNamed(s) AndAlso Not _inst.LinkedServers.Any(Function(l) String.Equals(l, s, StringComparison.OrdinalIgnoreCase)) Then
                    Throw New SqlServerError(15015, "The server '" & s & "' does not exist. Use sp_helpserver to show available servers.")
                End If
            Case "sp_linkedservers"
                Dim r As New StatementResult With {.Columns = New List(Of ResultColumn)}
                For Each c In {"SRV_NAME", "SRV_PROVIDERNAME", "SRV_PRODUCT", "SRV_DATASOURCE", "SRV_PROVIDERSTRING", "SRV_LOCATION", "SRV_CAT"}
                    r.Columns.Add(New ResultColumn(c, "nvarchar", If(c = "SRV_DATASOURCE" OrElse c = "SRV_PROVIDERSTRING", 4000, 128)))
                Next
                r.Rows.Add({_inst.Name, "SQLOLEDB", "SQL Server", _inst.Name, DBNull.Value, DBNull.Value, DBNull.Value})
                For Each l In _inst.LinkedServers
                    r.Rows.Add({l, "SQLOLEDB", "SQL Server", l, DBNull.Value, DBNull.Value, DBNull.Value})
                Next
                r.RowCount = r.Rows.Count
                results.Add(r)
            Case "sp_helptext"
                results.Add(HelpText(ArgText(Arg(positional, named, 0, "@objname"))))
            Case Else
                Throw New SqlServerError(2812, "Could not find stored procedure '" & name & "'.")
        End Select
    End Sub

    ''' <summary>sp_helptext: the text in rows of one nvarchar(255) column, split after each line end.</summary>
    Private Function HelpText(ByVal objname As String) As StatementResult
        Dim n = LastNamePart(If(objname, ""))
        Dim p = If(Meta Is Nothing, Nothing, Meta.FindProc(n))
        If p Is Nothing Then
            If Meta IsNot Nothing AndAlso Meta.FindTable(n) IsNot Nothing Then Throw New SqlServerError(15197, "There is no text for object '" & objname & "'.")
            Throw New SqlServerError(15009, "The object '" & objname & "' does not exist in database '" & Database & "' or is invalid for this operation.")
        End If
        Dim r As New StatementResult With {.Columns = New List(Of ResultColumn) From {New ResultColumn("Text", "nvarchar", 255)}}
        Dim sb As New StringBuilder()
        For Each ch In p.Text
            sb.Append(ch)
            If ch = vbLf OrElse sb.Length = 255 Then r.Rows.Add(New Object() {sb.ToString()}) : sb.Clear()
        Next
        If sb.Length > 0 Then r.Rows.Add(New Object() {sb.ToString()})
        r.RowCount = r.Rows.Count
        Return r
    End Function

    Private Sub Rename(ByVal objname As String, ByVal newname As String)
        Dim m = RequireMeta()
        Dim n = LastNamePart(If(objname, ""))
        Dim t = m.FindTable(n)
        If t Is Nothing Then Throw New SqlServerError(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (OBJECT) is wrong.", 11)
        If m.ObjectExists(newname) AndAlso Not String.Equals(n, newname, StringComparison.OrdinalIgnoreCase) Then
            Throw New SqlServerError(15335, "Error: The new name '" & newname & "' is already in use as a OBJECT name and would cause a duplicate that is not permitted.", 11)
        End If
        DbMeta.InTx(_cn, Sub()
                             DbMeta.Exec(_cn, "DROP TRIGGER IF EXISTS " & Q("__id_" & t.Name))
                             DbMeta.Exec(_cn, "ALTER TABLE " & Q(t.Name) & " RENAME TO " & Q(newname))
                             t.Name = newname
                             Dim trg = DbMeta.IdentityTriggerSql(t, t.Name)
                             If trg <> "" Then DbMeta.Exec(_cn, trg)
                         End Sub)
        SaveMeta()
    End Sub

    ' ---------------- databases ----------------

    Private Sub AttachDb(ByVal name As String, ByVal mdf As String, ByVal ldf As String)
        If name Is Nothing OrElse mdf Is Nothing Then Throw New SqlServerError(8144, "Procedure or function sp_attach_db has too many arguments specified.")
        If _inst.FindDatabase(name) IsNot Nothing Then Throw New SqlServerError(1801, "Database '" & name & "' already exists. Choose a different database name.")
        If Not File.Exists(Path.GetFullPath(mdf)) Then
            Throw New SqlServerError(5120, "Unable to open the physical file """ & mdf & """. Operating system error 2: ""2(The system cannot find the file specified.)"".")
        End If
        Dim e As New DatabaseEntry With {.Name = name, .DataFile = mdf, .LogFile = If(ldf, "")}
        SqlInstance.ForgetMeta(e.FullPath)
        Try
            SqlInstance.GetMeta(e.FullPath)
        Catch ex As SqliteException
            SqlInstance.ForgetMeta(e.FullPath)
            Throw New SqlServerError(5172, "The header for file '" & mdf & "' is not a valid database file header. The FILE SIZE property is incorrect.")
        End Try
        _inst.Databases.Add(e)
        _inst.SaveCatalog()
    End Sub

    Private Sub DetachDb(ByVal name As String)
        Dim e = If(name Is Nothing, Nothing, _inst.FindDatabase(name))
        If e Is Nothing Then Throw New SqlServerError(15010, "The database '" & name & "' does not exist. Supply a valid database name. To see available databases, use sys.databases.")
        If _db IsNot Nothing AndAlso _db.FullPath = e.FullPath Then Throw New SqlServerError(3703, "Cannot detach the database '" & name & "' because it is currently in use.")
        _inst.Databases.Remove(e)
        _inst.SaveCatalog()
        SqlInstance.ForgetMeta(e.FullPath)
    End Sub

    Private Sub CreateDatabase(ByVal st As CreateDatabaseStatement)
        Dim name = st.DatabaseName.Value
        If _inst.FindDatabase(name) IsNot Nothing Then Throw New SqlServerError(1801, "Database '" & name & "' already exists. Choose a different database name.")
        Dim files = Regex.Matches(StatementText(st), "FILENAME\s*=\s*N?'((?:[^']|'')*)'", RegexOptions.IgnoreCase)
        Dim mdf = If(files.Count > 0, files(0).Groups(1).Value.Replace("''", "'"), name & ".mdf")
        Dim ldf = If(files.Count > 1, files(1).Groups(1).Value.Replace("''", "'"), name & "_log.ldf")
        Dim e As New DatabaseEntry With {.Name = name, .DataFile = mdf, .LogFile = ldf}
        If File.Exists(e.FullPath) Then Throw New SqlServerError(5170, "Cannot create file '" & mdf & "' because it already exists. Change the file path or the file name, and retry the operation.")
        Using cn = SqlInstance.OpenConnection(e.FullPath, True, Nothing)
            DbMeta.EnsureTables(cn, "main")
        End Using
        If Not File.Exists(Path.GetFullPath(ldf)) Then File.WriteAllBytes(Path.GetFullPath(ldf), New Byte() {})
        SqlInstance.ForgetMeta(e.FullPath)
        _inst.Databases.Add(e)
        _inst.SaveCatalog()
    End Sub

    ''' <summary>DBCC SHRINKFILE (n, TRUNCATEONLY | size): one row, the 5th column the used 8 KB pages.</summary>
    Private Function Dbcc(ByVal text As String) As StatementResult
        Dim mm = Regex.Match(text, "shrinkfile\s*\(\s*(\d+)\s*(?:,\s*(\w+))?\s*\)", RegexOptions.IgnoreCase)
        If Not mm.Success Then Return Nothing
        Dim fileId = CInt(mm.Groups(1).Value)
        If _db Is Nothing Then Throw New SqlServerError(8985, "Could not locate file '" & fileId & "' for database 'master' in sys.database_files. The file either does not exist or was dropped.")
        If fileId = 1 AndAlso mm.Groups(2).Success AndAlso Regex.IsMatch(mm.Groups(2).Value, "^\d+$") Then DbMeta.Exec(_cn, "VACUUM")
        Dim f = If(fileId = 1, _db.FullPath, If(_db.LogFile <> "", Path.GetFullPath(_db.LogFile), ""))
        Dim pages = If(f <> "" AndAlso File.Exists(f), CInt(New FileInfo(f).Length \ 8192), 0)
        Dim r As New StatementResult With {.Columns = New List(Of ResultColumn)}
        For Each c In {"DbId", "FileId", "CurrentSize", "MinimumSize", "UsedPages", "EstimatedPages"}
            r.Columns.Add(New ResultColumn(c, "int"))
        Next
        r.Rows.Add(New Object() {5, fileId, pages, Math.Min(pages, 128), pages, pages})
        r.RowCount = 1
        Return r
    End Function

    ''' <summary>BACKUP DATABASE [x] (or @name) TO DISK = 'path' (or @path): a consistent copy of the SQLite file.</summary>
    Private Sub Backup(ByVal st As BackupDatabaseStatement)
        Dim name = If(st.DatabaseName.ValueExpression Is Nothing, st.DatabaseName.Value, ArgText(ArgValue(st.DatabaseName.ValueExpression)))
        Dim e = _inst.FindDatabase(name)
        If e Is Nothing Then Throw New SqlServerError(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
        For Each d In st.Devices
            Dim target = ArgText(ArgValue(d.PhysicalDevice))
            If target Is Nothing Then Continue For
            Dim full = Path.GetFullPath(target)
            If File.Exists(full) Then File.Delete(full)
            Using cn = SqlInstance.OpenConnection(e.FullPath, False, Nothing)
                DbMeta.Exec(cn, "VACUUM INTO $p0", full)
            End Using
        Next
    End Sub
End Class
