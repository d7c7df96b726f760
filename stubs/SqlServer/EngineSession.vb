' SQL Server stand-in (not Microsoft SQL Server): a session on one database; runs T-SQL batches
' (split by ScriptDom) statement by statement on SQLite, as SQL Server would answer them.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Partial Public Class SqlSession
    Private ReadOnly _inst As SqlInstance
    Private _db As DatabaseEntry
    Private _cn As SqliteConnection
    Private ReadOnly _attached As New Dictionary(Of String, String)
    Private _params As IDictionary(Of String, Object)
    Private _tokens As IList(Of TSqlParserToken)
    Private ReadOnly _catalogs As New Dictionary(Of String, Integer)
    ''' <summary>A SQL Server error raised inside a SQLite function call, reported instead of SQLite's.</summary>
    Public PendingError As SqlServerError

    Friend Sub New(ByVal inst As SqlInstance, ByVal db As DatabaseEntry)
        _inst = inst
        _db = db
        _cn = SqlInstance.OpenConnection(If(db Is Nothing, Nothing, db.FullPath), False, Me)
        If db IsNot Nothing Then SqlInstance.GetMeta(db.FullPath)
    End Sub

    ''' <summary>The current database name.</summary>
    Public ReadOnly Property Database As String
        Get
            Return If(_db Is Nothing, "master", _db.Name)
        End Get
    End Property

    Friend ReadOnly Property Meta As DbMeta
        Get
            If _db Is Nothing Then Return Nothing
            Return SqlInstance.GetMeta(_db.FullPath)
        End Get
    End Property

    Public Sub Close()
        SyncLock SqlInstance.EngineLock
            If _cn IsNot Nothing Then _cn.Dispose()
            _cn = Nothing
        End SyncLock
    End Sub

    ''' <summary>Runs a T-SQL batch; one result per statement that gives rows, a count or an error.</summary>
    Public Function ExecuteBatch(ByVal sql As String, Optional ByVal parameters As IDictionary(Of String, Object) = Nothing) As List(Of StatementResult)
        SyncLock SqlInstance.EngineLock
            Dim results As New List(Of StatementResult)
            _params = If(parameters, New Dictionary(Of String, Object))
            RunBatch(sql, results)
            Return results
        End SyncLock
    End Function

    ''' <summary>A procedure called by name through RPC (e.g. sp_helptext @objname).</summary>
    Public Function ExecuteProcedure(ByVal name As String, ByVal parameters As IDictionary(Of String, Object)) As List(Of StatementResult)
        SyncLock SqlInstance.EngineLock
            Dim results As New List(Of StatementResult)
            _params = If(parameters, New Dictionary(Of String, Object))
            Dim named As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            Dim positional As New List(Of Object)
            For Each kv In _params
                Dim k = If(kv.Key.StartsWith("@"), kv.Key, "@" & kv.Key)
                named(k) = kv.Value
                positional.Add(kv.Value)
            Next
            Guard(results, Sub() RunProcedure(name, positional, named, results))
            Return results
        End SyncLock
    End Function

    Private Shared Function Fail(ByVal number As Integer, ByVal message As String, Optional ByVal severity As Integer = 16) As StatementResult
        Return New StatementResult With {.ErrorNumber = number, .ErrorMessage = message, .ErrorSeverity = severity}
    End Function

    Private Sub Guard(ByVal results As List(Of StatementResult), ByVal work As Action)
        PendingError = Nothing
        Try
            work()
        Catch ex As SqlServerError
            results.Add(Fail(ex.Number, ex.Message, ex.Severity))
        Catch ex As SqliteException
            If PendingError IsNot Nothing Then
                results.Add(Fail(PendingError.Number, PendingError.Message, PendingError.Severity))
            Else
                results.Add(MapSqliteError(ex))
            End If
        Catch ex As InvalidOperationException When ex.Message.StartsWith("Must add values")
            results.Add(Fail(137, "Must declare the scalar variable """ & Regex.Match(_lastSql, "@\w+").Value & """.", 15))
        Catch ex As Exception
            results.Add(Fail(50000, ex.Message))
        End Try
        PendingError = Nothing
    End Sub

    Private Function MapSqliteError(ByVal ex As SqliteException) As StatementResult
        Dim msg = ex.Message
        Dim m = Regex.Match(msg, "^SQLite Error \d+: '(.*)'\.?$", RegexOptions.Singleline)
        If m.Success Then msg = m.Groups(1).Value
        m = Regex.Match(msg, "^no such table: (?:[^.]+\.)?(.+)$")
        If m.Success Then Return Fail(208, "Invalid object name '" & m.Groups(1).Value & "'.")
        m = Regex.Match(msg, "^no such column: (?:.+\.)?(.+)$")
        If m.Success Then Return Fail(207, "Invalid column name '" & m.Groups(1).Value.Trim("["c, "]"c) & "'.")
        m = Regex.Match(msg, "^ambiguous column name: (?:.+\.)?(.+)$")
        If m.Success Then Return Fail(209, "Ambiguous column name '" & m.Groups(1).Value & "'.")
        m = Regex.Match(msg, "^NOT NULL constraint failed: ([^.]+)\.(.+)$")
        ' This message always ends "INSERT fails.". SQL Server ends it with "UPDATE fails." when
        ' the NULL comes from an UPDATE.
        If m.Success Then Return Fail(515, "Cannot insert the value NULL into column '" & m.Groups(2).Value & "', table '" & Database & ".dbo." & m.Groups(1).Value & "'; column does not allow nulls. INSERT fails.")
        m = Regex.Match(msg, "^UNIQUE constraint failed: ([^.]+)\.")
        If m.Success Then
            Dim t = If(Meta Is Nothing, Nothing, Meta.FindTable(m.Groups(1).Value))
            ' Every SQLite UNIQUE failure is reported as a PRIMARY KEY violation, error 2627. SQL
            ' Server names a UNIQUE KEY constraint in error 2627 and uses error 2601 for a
            ' duplicate in a unique index.
            Return Fail(2627, "Violation of PRIMARY KEY constraint '" & If(t Is Nothing, "PK", t.PkName) & "'. Cannot insert duplicate key in object 'dbo." & m.Groups(1).Value & "'.", 14)
        End If
        m = Regex.Match(msg, "near ""(.*)"": syntax error")
        If m.Success Then Return Fail(102, "Incorrect syntax near '" & m.Groups(1).Value & "'.", 15)
        m = Regex.Match(msg, "^(\d+) values for (\d+) columns")
        If m.Success Then
            If CInt(m.Groups(1).Value) > CInt(m.Groups(2).Value) Then Return Fail(110, "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.", 15)
            Return Fail(109, "There are more columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.", 15)
        End If
        If msg.Contains("values were supplied") OrElse msg.Contains("columns but") Then Return Fail(213, "Column name or number of supplied values does not match table definition.")
        ' SQLite messages not matched above come back as error 50000 with SQLite's wording. SQL
        ' Server reserves 50000 for user messages raised by RAISERROR.
        Return Fail(50000, msg)
    End Function

    Private Shared ReadOnly CreateProcRx As New Regex("^(\s|--[^\n]*\n|/\*.*?\*/)*CREATE\s+PROC(EDURE)?\b", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

    Private Sub RunBatch(ByVal sql As String, ByVal results As List(Of StatementResult))
        If CreateProcRx.IsMatch(sql) Then
            Guard(results, Sub() CreateProcedure(sql))
            Return
        End If
        Dim parser As New TSql160Parser(True)
        Dim errors As IList(Of ParseError) = Nothing
        Dim script = TryCast(parser.Parse(New StringReader(sql), errors), TSqlScript)
        If errors IsNot Nothing AndAlso errors.Count > 0 Then
            ' Only the first parse error is reported, always as error 102 with severity 15. SQL
            ' Server uses other numbers for some syntax errors, such as 156 for a keyword in the
            ' wrong place.
            results.Add(Fail(102, errors(0).Message, 15))
            Return
        End If
        Dim saved = _tokens
        _tokens = script.ScriptTokenStream
        Try
            For Each b In script.Batches
                For Each st In b.Statements
                    RunStatement(st, results)
                Next
            Next
        Finally
            _tokens = saved
        End Try
    End Sub

    Private Sub RunStatement(ByVal st As TSqlStatement, ByVal results As List(Of StatementResult))
        If TypeOf st Is IfStatement Then
            Dim ifs = DirectCast(st, IfStatement)
            Dim cond As Boolean
            Dim ok = True
            Dim n = results.Count
            Guard(results, Sub()
                               Dim tr As New SqlTranslator(Me, _tokens, ifs.Predicate)
                               Dim r = Query(tr, "SELECT CASE WHEN " & tr.Tx(ifs.FirstTokenIndex + 1, ifs.Predicate.LastTokenIndex) & " THEN 1 ELSE 0 END", Nothing)
                               cond = CLng(r.Rows(0)(0)) = 1
                           End Sub)
            If results.Count > n Then Return
            If cond Then
                RunStatement(ifs.ThenStatement, results)
            ElseIf ifs.ElseStatement IsNot Nothing Then
                RunStatement(ifs.ElseStatement, results)
            End If
            Return
        End If
        If TypeOf st Is BeginEndBlockStatement Then
            For Each s In DirectCast(st, BeginEndBlockStatement).StatementList.Statements
                RunStatement(s, results)
            Next
            Return
        End If
        If TypeOf st Is ExecuteStatement Then
            Dim ent = DirectCast(st, ExecuteStatement).ExecuteSpecification.ExecutableEntity
            If TypeOf ent Is ExecutableStringList Then
                Dim sb As New StringBuilder()
                For Each v In DirectCast(ent, ExecutableStringList).Strings
                    If TypeOf v Is StringLiteral Then sb.Append(DirectCast(v, StringLiteral).Value)
                    If TypeOf v Is VariableReference Then sb.Append(CStr(ParamValue(DirectCast(v, VariableReference).Name)))
                Next
                Dim saved = _tokens
                Try
                    RunBatch(sb.ToString(), results)
                Finally
                    _tokens = saved
                End Try
                Return
            End If
        End If
        Guard(results, Sub() RunSimple(st, results))
    End Sub

    Private Function ParamValue(ByVal name As String) As Object
        For Each kv In _params
            Dim k = If(kv.Key.StartsWith("@"), kv.Key, "@" & kv.Key)
            If String.Equals(k, name, StringComparison.OrdinalIgnoreCase) Then Return If(kv.Value, DBNull.Value)
        Next
        Throw New SqlServerError(137, "Must declare the scalar variable """ & name & """.", 15)
    End Function

    Private Function StatementText(ByVal f As TSqlFragment) As String
        Dim sb As New StringBuilder()
        For i = f.FirstTokenIndex To f.LastTokenIndex : sb.Append(_tokens(i).Text) : Next
        Return sb.ToString()
    End Function

    Private Sub RunSimple(ByVal st As TSqlStatement, ByVal results As List(Of StatementResult))
        Dim tn = st.GetType().Name
        ' SET options, transaction statements and PRINT are skipped with no effect here. ROLLBACK
        ' undoes nothing and PRINT returns no message. SQL Server applies the option, rolls back
        ' the work and sends the printed text as an informational message.
        If tn.Contains("Set") OrElse tn.Contains("Transaction") OrElse TypeOf st Is PrintStatement Then Return
        Select Case True
            Case TypeOf st Is SelectStatement
                Dim tr As New SqlTranslator(Me, _tokens, st)
                results.Add(Query(tr, tr.Tx(st), DirectCast(st, SelectStatement).QueryExpression))
            Case TypeOf st Is InsertStatement
                Dim tr As New SqlTranslator(Me, _tokens, st)
                results.Add(NonQuery(tr, TranslateInsert(DirectCast(st, InsertStatement), tr)))
            Case TypeOf st Is DeleteStatement
                Dim tr As New SqlTranslator(Me, _tokens, st)
                results.Add(NonQuery(tr, tr.Tx(st)))
            Case TypeOf st Is UpdateStatement
                Dim tr As New SqlTranslator(Me, _tokens, st)
                results.Add(NonQuery(tr, TranslateUpdate(DirectCast(st, UpdateStatement), tr)))
            Case TypeOf st Is ExecuteStatement
                RunExecute(DirectCast(st, ExecuteStatement), results)
            Case TypeOf st Is CreateTableStatement
                CreateTable(DirectCast(st, CreateTableStatement))
            Case TypeOf st Is AlterTableAddTableElementStatement
                AlterAdd(DirectCast(st, AlterTableAddTableElementStatement))
            Case TypeOf st Is AlterTableDropTableElementStatement
                AlterDrop(DirectCast(st, AlterTableDropTableElementStatement))
            Case TypeOf st Is AlterTableAlterColumnStatement
                AlterColumn(DirectCast(st, AlterTableAlterColumnStatement))
            Case TypeOf st Is DropTableStatement
                DropTables(DirectCast(st, DropTableStatement))
            Case TypeOf st Is DropProcedureStatement
                DropProcedures(DirectCast(st, DropProcedureStatement))
            Case TypeOf st Is CreateDatabaseStatement
                CreateDatabase(DirectCast(st, CreateDatabaseStatement))
            Case TypeOf st Is DbccStatement
                Dim r = Dbcc(StatementText(st))
                If r IsNot Nothing Then results.Add(r)
            Case TypeOf st Is BackupDatabaseStatement
                Backup(DirectCast(st, BackupDatabaseStatement))
            Case TypeOf st Is CreateProcedureStatement
                Throw New SqlServerError(111, "'CREATE/ALTER PROCEDURE' must be the first statement in a query batch.", 15)
            Case Else
                ' Statement types not handled above, such as DECLARE, WHILE or CREATE VIEW, are
                ' rejected as error 102 here. SQL Server runs these statements.
                Dim t = _tokens(st.FirstTokenIndex).Text
                Throw New SqlServerError(102, "Incorrect syntax near '" & t & "'.", 15)
        End Select
    End Sub

    ' ---------------- queries ----------------

    Private Shared ReadOnly Trace As Boolean = Environment.GetEnvironmentVariable("SQLSTANDIN_TRACE") = "1"

    Private _lastSql As String = ""

    Private Sub BindAndRefresh(ByVal cmd As SqliteCommand, ByVal tr As SqlTranslator)
        _lastSql = cmd.CommandText
        If Trace Then Console.Error.WriteLine("[sqlite] " & cmd.CommandText)
        If tr IsNot Nothing AndAlso tr.NeededCatalogs.Count > 0 Then
            Dim m = Meta
            Dim ver = If(m Is Nothing, -1, m.Version)
            Dim stale = tr.NeededCatalogs.Where(Function(c) Not _catalogs.ContainsKey(c) OrElse _catalogs(c) <> ver).ToList()
            If stale.Count > 0 Then
                CatalogViews.Refresh(_cn, stale, m, Database)
                For Each c In stale : _catalogs(c) = ver : Next
            End If
        End If
        For Each kv In _params
            Dim k = If(kv.Key.StartsWith("@"), kv.Key, "@" & kv.Key)
            If cmd.CommandText.IndexOf(k, StringComparison.OrdinalIgnoreCase) >= 0 Then cmd.Parameters.AddWithValue(k.ToLowerInvariant(), ToSqlite(kv.Value))
        Next
    End Sub

    Private Function NonQuery(ByVal tr As SqlTranslator, ByVal sql As String) As StatementResult
        Using cmd = _cn.CreateCommand()
            cmd.CommandText = sql
            BindAndRefresh(cmd, tr)
            Dim n = cmd.ExecuteNonQuery()
            Return New StatementResult With {.RowCount = n}
        End Using
    End Function

    ''' <summary>Names SQL Server gives the select list's columns (Nothing when a * needs SQLite's names).</summary>
    Private Shared Function ResultNames(ByVal qe As QueryExpression) As List(Of String)
        Do
            If TypeOf qe Is BinaryQueryExpression Then
                qe = DirectCast(qe, BinaryQueryExpression).FirstQueryExpression
            ElseIf TypeOf qe Is QueryParenthesisExpression Then
                qe = DirectCast(qe, QueryParenthesisExpression).QueryExpression
            Else
                Exit Do
            End If
        Loop
        Dim qs = TryCast(qe, QuerySpecification)
        If qs Is Nothing Then Return Nothing
        Dim names As New List(Of String)
        For Each el In qs.SelectElements
            If TypeOf el Is SelectStarExpression Then
                If names.Contains(Nothing) Then Return Nothing
                names.Add(Nothing)
                Continue For
            End If
            Dim se = TryCast(el, SelectScalarExpression)
            If se Is Nothing Then Continue For
            If se.ColumnName IsNot Nothing Then
                names.Add(se.ColumnName.Value)
                Continue For
            End If
            Dim e = se.Expression
            Do While TypeOf e Is ParenthesisExpression
                e = DirectCast(e, ParenthesisExpression).Expression
            Loop
            Dim cr = TryCast(e, ColumnReferenceExpression)
            If cr IsNot Nothing AndAlso cr.MultiPartIdentifier IsNot Nothing AndAlso cr.ColumnType = ColumnType.Regular Then
                names.Add(cr.MultiPartIdentifier.Identifiers.Last().Value)
            Else
                names.Add("")
            End If
        Next
        Return names
    End Function

    Friend Function Query(ByVal tr As SqlTranslator, ByVal sql As String, ByVal qe As QueryExpression) As StatementResult
        Dim res As New StatementResult With {.Columns = New List(Of ResultColumn)}
        Using cmd = _cn.CreateCommand()
            cmd.CommandText = sql
            BindAndRefresh(cmd, tr)
            Using r = cmd.ExecuteReader()
                Dim n = r.FieldCount
                Dim names = If(qe Is Nothing, Nothing, ResultNames(qe))
                If names IsNot Nothing AndAlso names.Contains(Nothing) Then
                    ' The one * stands for the columns the other select items leave.
                    Dim star = names.IndexOf(Nothing), k = n - (names.Count - 1)
                    names.RemoveAt(star)
                    If k >= 0 Then names.InsertRange(star, Enumerable.Range(star, k).Select(Function(j) r.GetName(j)))
                End If
                If names IsNot Nothing AndAlso names.Count <> n Then names = Nothing
                Dim decl(n - 1) As ResultColumn
                For i = 0 To n - 1
                    Try
                        Dim d = r.GetDataTypeName(i)
                        If d <> "INTEGER" AndAlso d <> "REAL" AndAlso d <> "TEXT" AndAlso d <> "BLOB" Then decl(i) = FromDecl(d)
                    Catch
                    End Try
                Next
                Dim raw As New List(Of Object())
                Do While r.Read()
                    Dim row(n - 1) As Object
                    For i = 0 To n - 1 : row(i) = r.GetValue(i) : Next
                    raw.Add(row)
                Loop
                For i = 0 To n - 1
                    ' A column's type comes from the values returned unless SQLite reports a
                    ' declared type. Integers become int or bigint, and a column with no non-null
                    ' values becomes int. SQL Server takes result types from the query's declared
                    ' types, not from the data.
                    Dim rc = If(decl(i), InferColumn(raw, i))
                    rc.Name = If(names IsNot Nothing, names(i), r.GetName(i))
                    If (rc.TypeName.EndsWith("char")) AndAlso rc.Length > 0 Then rc.Length = Math.Max(rc.Length, 1)
                    res.Columns.Add(rc)
                Next
                For Each row In raw
                    Dim outRow(n - 1) As Object
                    For i = 0 To n - 1 : outRow(i) = FromSqlite(row(i), res.Columns(i)) : Next
                    res.Rows.Add(outRow)
                Next
                ' Text longer than a declared length (SQLite does not cut it) makes the column max.
                For i = 0 To n - 1
                    Dim c = res.Columns(i)
                    If c.TypeName.EndsWith("char") AndAlso c.Length > 0 Then
                        For Each row In res.Rows
                            If TypeOf row(i) Is String AndAlso CStr(row(i)).Length > c.Length Then c.Length = If(CStr(row(i)).Length > 4000, -1, 4000) : Exit For
                        Next
                    End If
                Next
            End Using
        End Using
        res.RowCount = res.Rows.Count
        Return res
    End Function

    Private Shared ReadOnly DateRx As New Regex("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$")

    Private Shared Function InferColumn(ByVal rows As List(Of Object()), ByVal i As Integer) As ResultColumn
        Dim hasLong = False, hasDbl = False, hasStr = False, hasBlob = False, big = False, maxLen = 1
        For Each row In rows
            Dim v = row(i)
            If TypeOf v Is Long Then
                hasLong = True
                If CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue Then big = True
            ElseIf TypeOf v Is Double Then
                hasDbl = True
            ElseIf TypeOf v Is String Then
                hasStr = True : maxLen = Math.Max(maxLen, CStr(v).Length)
            ElseIf TypeOf v Is Byte() Then
                hasBlob = True
            End If
        Next
        ' Text in the yyyy-mm-dd hh:mm:ss.fff form is typed datetime even when it came from a
        ' string literal, and other text is always nvarchar. SQL Server types a plain 'x' literal
        ' as varchar and such a date-like literal as varchar as well.
        If hasStr AndAlso Not hasLong AndAlso Not hasDbl AndAlso Not hasBlob AndAlso rows.All(Function(row) TypeOf row(i) IsNot String OrElse DateRx.IsMatch(CStr(row(i)))) Then Return New ResultColumn("", "datetime")
        If hasStr Then Return New ResultColumn("", "nvarchar", If(maxLen > 4000, -1, 4000))
        If hasBlob Then Return New ResultColumn("", "varbinary", -1)
        If hasDbl Then Return New ResultColumn("", "float")
        If big Then Return New ResultColumn("", "bigint")
        Return New ResultColumn("", "int")
    End Function

    ''' <summary>UPDATE ... FROM with SQL Server's meaning: the rows updated are the FROM clause's rows of the target.</summary>
    Private Function TranslateUpdate(ByVal st As UpdateStatement, ByVal tr As SqlTranslator) As String
        Dim spec = st.UpdateSpecification
        Dim target = TryCast(spec.Target, NamedTableReference)
        If target Is Nothing Then Throw New SqlServerError(102, "Incorrect syntax near 'UPDATE'.", 15)
        Dim tgt = tr.Tx(target.SchemaObject)
        Dim tname = target.SchemaObject.BaseIdentifier.Value
        Dim cols As New List(Of String), exprs As New List(Of String)
        For Each sc In spec.SetClauses
            Dim a = TryCast(sc, AssignmentSetClause)
            ' An assignment to a variable (SET @v = col) has no column, so it is rejected here as
            ' error 102. SQL Server accepts variable assignment in an UPDATE.
            If a Is Nothing OrElse a.Column Is Nothing Then Throw New SqlServerError(102, "Incorrect syntax near 'SET'.", 15)
            cols.Add(Q(a.Column.MultiPartIdentifier.Identifiers.Last().Value))
            exprs.Add(tr.Tx(a.NewValue))
        Next
        Dim where = If(spec.WhereClause IsNot Nothing AndAlso spec.WhereClause.SearchCondition IsNot Nothing, " WHERE " & tr.Tx(spec.WhereClause.SearchCondition), "")
        If spec.FromClause Is Nothing Then
            Return "UPDATE " & tgt & " SET " & String.Join(", ", cols.Select(Function(c, i) c & " = " & exprs(i))) & where
        End If
        Dim refs As New List(Of NamedTableReference)
        For Each t In spec.FromClause.TableReferences : CollectTables(t, refs) : Next
        Dim qual As String = Nothing
        For Each r In refs
            If r.Alias IsNot Nothing AndAlso String.Equals(r.Alias.Value, tname, StringComparison.OrdinalIgnoreCase) Then qual = Q(r.Alias.Value) : Exit For
        Next
        If qual Is Nothing Then
            For Each r In refs
                If String.Equals(r.SchemaObject.BaseIdentifier.Value, tname, StringComparison.OrdinalIgnoreCase) Then
                    qual = Q(If(r.Alias IsNot Nothing, r.Alias.Value, r.SchemaObject.BaseIdentifier.Value))
                    Exit For
                End If
            Next
        End If
        Dim froms = String.Join(", ", spec.FromClause.TableReferences.Select(Function(t) tr.Tx(t)))
        If qual Is Nothing Then
            Return "UPDATE " & tgt & " SET " & String.Join(", ", cols.Select(Function(c, i) c & " = " & exprs(i))) & " FROM " & froms & where
        End If
        Return "UPDATE " & tgt & " AS [__t] SET " & String.Join(", ", cols.Select(Function(c, i) c & " = [__s].[__v" & i & "]")) &
            " FROM (SELECT " & qual & ".rowid AS [__rid]" & String.Concat(exprs.Select(Function(e, i) ", " & e & " AS [__v" & i & "]")) &
            " FROM " & froms & where & ") AS [__s] WHERE [__t].rowid = [__s].[__rid]"
    End Function

    ''' <summary>INSERT without a column list leaves out the identity column, as SQL Server does.</summary>
    Private Function TranslateInsert(ByVal st As InsertStatement, ByVal tr As SqlTranslator) As String
        Dim spec = st.InsertSpecification
        Dim target = TryCast(spec.Target, NamedTableReference)
        If target Is Nothing OrElse (spec.Columns IsNot Nothing AndAlso spec.Columns.Count > 0) OrElse spec.InsertSource Is Nothing Then Return tr.Tx(st)
        Dim son = target.SchemaObject
        Dim m As DbMeta = Meta
        If son.DatabaseIdentifier IsNot Nothing Then
            Dim inst = If(son.ServerIdentifier Is Nothing, _inst, _inst.ResolveServer(son.ServerIdentifier.Value))
            Dim e = inst.FindDatabase(son.DatabaseIdentifier.Value)
            m = If(e Is Nothing, Nothing, SqlInstance.GetMeta(e.FullPath))
        End If
        Dim t = If(m Is Nothing, Nothing, m.FindTable(son.BaseIdentifier.Value))
        If t Is Nothing OrElse Not t.Columns.Any(Function(c) c.Identity) Then Return tr.Tx(st)
        Return "INSERT INTO " & tr.Tx(son) & " (" & String.Join(", ", t.Columns.Where(Function(c) Not c.Identity).Select(Function(c) Q(c.Name))) & ") " & tr.Tx(spec.InsertSource)
    End Function

    Private Shared Sub CollectTables(ByVal t As TableReference, ByVal refs As List(Of NamedTableReference))
        If TypeOf t Is NamedTableReference Then
            refs.Add(DirectCast(t, NamedTableReference))
        ElseIf TypeOf t Is JoinTableReference Then
            CollectTables(DirectCast(t, JoinTableReference).FirstTableReference, refs)
            CollectTables(DirectCast(t, JoinTableReference).SecondTableReference, refs)
        ElseIf TypeOf t Is JoinParenthesisTableReference Then
            CollectTables(DirectCast(t, JoinParenthesisTableReference).Join, refs)
        End If
    End Sub

    ' ---------------- names ----------------

    ''' <summary>SQLite text for a table name: catalog views, this database, [db].dbo.x and [server].[db].dbo.x.</summary>
    Friend Function ResolveObjectName(ByVal son As SchemaObjectName, ByVal tr As SqlTranslator) As String
        Dim base = son.BaseIdentifier.Value
        Dim schema = If(son.SchemaIdentifier Is Nothing OrElse son.SchemaIdentifier.Value = "", Nothing, son.SchemaIdentifier.Value)
        Dim dbName = If(son.DatabaseIdentifier Is Nothing, Nothing, son.DatabaseIdentifier.Value)
        Dim server = If(son.ServerIdentifier Is Nothing, Nothing, son.ServerIdentifier.Value)
        If schema IsNot Nothing AndAlso schema.ToUpperInvariant() = "INFORMATION_SCHEMA" Then
            Dim cat = "__is_" & base.ToLowerInvariant()
            If CatalogViews.Names.Contains(cat) Then tr.NeededCatalogs.Add(cat) : Return "temp." & cat
        End If
        Dim lb = base.ToLowerInvariant()
        If (lb = "sysobjects" OrElse lb = "syscolumns" OrElse lb = "systypes") AndAlso (schema Is Nothing OrElse schema.ToLowerInvariant() = "dbo" OrElse schema.ToLowerInvariant() = "sys") Then
            tr.NeededCatalogs.Add("__" & lb)
            Return "temp.__" & lb
        End If
        ' The schema part is dropped, so every schema name reaches the same table. A sys catalog
        ' view other than the three above, such as sys.tables, is looked up as an ordinary table.
        ' SQL Server resolves each schema separately and always provides its catalog views.
        If dbName Is Nothing Then Return Q(base)
        Dim inst = _inst
        If server IsNot Nothing Then inst = _inst.ResolveServer(server)
        Dim entry = inst.FindDatabase(dbName)
        If entry Is Nothing Then Throw New SqlServerError(208, "Invalid object name '" & String.Join(".", son.Identifiers.Select(Function(x) x.Value)) & "'.")
        If _db IsNot Nothing AndAlso entry.FullPath = _db.FullPath Then Return Q(base)
        Return Attach(entry.FullPath) & "." & Q(base)
    End Function

    Private Function Attach(ByVal fullPath As String) As String
        Dim a As String = Nothing
        If _attached.TryGetValue(fullPath, a) Then Return a
        If Not File.Exists(fullPath) Then Throw New SqlServerError(5120, "Unable to open the physical file """ & fullPath & """. Operating system error 2: ""2(The system cannot find the file specified.)"".")
        a = "[__db" & (_attached.Count + 1) & "]"
        DbMeta.Exec(_cn, "ATTACH DATABASE $p0 AS " & a, fullPath)
        _attached(fullPath) = a
        Return a
    End Function

    Private Shared Function LastNamePart(ByVal n As String) As String
        Dim parts = Regex.Matches(n, "\[([^\]]*)\]|([^.\[\]]+)")
        If parts.Count = 0 Then Return n.Trim()
        Dim last = parts(parts.Count - 1)
        Return If(last.Groups(1).Success, last.Groups(1).Value, last.Groups(2).Value.Trim())
    End Function

    Friend Function ObjectId(ByVal n As Object) As Object
        If Meta Is Nothing OrElse TypeOf n Is DBNull Then Return DBNull.Value
        ' OBJECT_ID here uses only the last part of the name and searches only the current
        ' database's tables and procedures, giving NULL in master. SQL Server resolves the
        ' database and schema parts and also finds views, functions and system objects.
        Dim name = LastNamePart(CStr(n))
        Dim t = Meta.FindTable(name)
        If t IsNot Nothing Then Return CLng(t.Id)
        Dim p = Meta.FindProc(name)
        If p IsNot Nothing Then Return CLng(p.Id)
        Return DBNull.Value
    End Function

    Friend Function ObjectProperty(ByVal id As Object, ByVal prop As Object) As Object
        If Meta Is Nothing OrElse TypeOf id Is DBNull Then Return DBNull.Value
        Dim i = CLng(ToDouble(id))
        Dim isTable = Meta.Tables.Any(Function(t) t.Id = i)
        Dim isProc = Meta.Procs.Any(Function(p) p.Id = i)
        If Not isTable AndAlso Not isProc Then Return DBNull.Value
        Select Case CStr(prop).ToLowerInvariant()
            ' Only IsProcedure is answered, and every other property gives NULL. SQL Server's
            ' OBJECTPROPERTY answers many more, such as IsTable and IsUserTable.
            Case "isprocedure" : Return If(isProc, 1L, 0L)
        End Select
        Return DBNull.Value
    End Function

    Friend Function ColumnProperty(ByVal id As Object, ByVal col As Object, ByVal prop As Object) As Object
        If Meta Is Nothing OrElse TypeOf id Is DBNull OrElse TypeOf col Is DBNull Then Return DBNull.Value
        Dim i = CLng(ToDouble(id))
        Dim t = Meta.Tables.FirstOrDefault(Function(x) x.Id = i)
        If t Is Nothing Then Return DBNull.Value
        Dim c = t.FindColumn(CStr(col))
        If c Is Nothing Then Return DBNull.Value
        Select Case CStr(prop).ToLowerInvariant()
            ' Only IsIdentity is answered. Other COLUMNPROPERTY names, such as AllowsNull or
            ' Precision, give NULL here but real values in SQL Server.
            Case "isidentity" : Return If(c.Identity, 1L, 0L)
        End Select
        Return DBNull.Value
    End Function
End Class
