' Brings the schema of a database in line with an original database: tables are compared and
' missing ones created, then columns are compared table by table and missing ones added, and
' stored procedures are recreated from the original's text. tablesCompare drives tableMake, and
' fieldsCompare drives fieldsMake, which asks fieldPrimary and fieldIdentity about key and
' identity columns. ajustaStoreds uses loadStored, textoStored and executeQuery. The grid views
' gdvOriginal, gdvComum, gdvOriginal_C and gdvComum_C hold the metadata being compared, and both
' builders read column rows from gdvOriginal_C, so it must hold the right table's columns when
' they run. Progress goes to pbStatus and gbxStatus, with frmEvent called after each update.
Imports System.Data.SqlClient

Partial Public Class Frm_Ajusta_BD
    Inherits System.Windows.Forms.Form

#Region " Métodos "

    ''' <summary>
    ''' Walks every table of the original list and compares the two column lists for it position by
    ''' position. The first index whose names differ is taken as a missing column, added through
    ''' fieldsMake, and the same table is then checked again from its first column. Returns True
    ''' only when every table passes; a failed fieldsTable, an original with fewer columns, a failed
    ''' add or an exception gives False. Column names are compared case-sensitively, unlike table
    ''' names in tablesCompare.
    ''' </summary>
    Private Function fieldsCompare() As Boolean

        Dim intRowO As Integer
        Dim intRowC As Integer
        Dim strTabela As String

        fieldsCompare = False

        Try

            For intRowO = 0 To gdvOriginal.RowCount - 1
                strTabela = gdvOriginal.GetRowCellDisplayText(intRowO, "TABLE_NAME")

' Reentry point after a column is added: fieldsTable runs again and the column scan restarts at
' index 0 for the same table.
VerificaNovamente:

                If fieldsTable(strTabela) = False Then
                    fieldsCompare = False
                    Exit Function
                End If

                ' An original with fewer columns than the table in use is treated as older and the
                ' update is refused. With equal or more columns the scan goes on, and the extra
                ' columns are what it adds.
                If gdvOriginal_C.RowCount < gdvComum_C.RowCount Then
                    MsgBox("O banco de dados original (tabela " & strTabela & ") está com uma versão anterior ao banco de dados em uso, não é possível atualizar!", MsgBoxStyle.Exclamation, "bd.net")
                    Exit Function
                End If

                For intRowC = 0 To gdvOriginal_C.RowCount - 1
                    ' A table with one column would divide 0 by 0, so it shows 100 directly.
                    ' Otherwise, with 5 columns, index 2 gives 2 / 4 * 100 = 50.
                    If gdvOriginal_C.RowCount - 1 = 0 Then
                        pbStatus.Position = 100
                    Else
                        pbStatus.Position = CInt(intRowC / (gdvOriginal_C.RowCount - 1) * 100)
                    End If
                    gbxStatus.Text = "Comparando  [" & strTabela & "]/campos [" & gdvOriginal_C.GetRowCellDisplayText(intRowC, "COLUMN_NAME") & "] [" & intRowC + 1 & " de " & gdvOriginal_C.RowCount & "] ..."
                    frmEvent()

                    ' The match is positional, so the i-th original column must carry the same
                    ' name as the i-th column in use.
                    If gdvOriginal_C.GetRowCellDisplayText(intRowC, "COLUMN_NAME") <> gdvComum_C.GetRowCellDisplayText(intRowC, "COLUMN_NAME") Then
                        gbxStatus.Text = "Criando campo [" & gdvOriginal_C.GetRowCellDisplayText(intRowC, "COLUMN_NAME") & "] ..."
                        frmEvent()

                        ' On success the jump restarts this table rather than letting the For go
                        ' on, since the column lists changed under the loop.
                        If fieldsMake(strTabela, intRowC) Then
                            GoTo VerificaNovamente
                        Else
                            MsgBox("Ocorreu um erro ao criar o campo (" & gdvOriginal_C.GetRowCellDisplayText(intRowC, "COLUMN_NAME") & ") na tabela (" & strTabela & ")", MsgBoxStyle.Critical, "bd.net")
                            Exit Function
                        End If

                    End If
                Next
            Next

            fieldsCompare = True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Compares the original's table list with the one in use position by position, ignoring case,
    ''' and creates the first missing table it meets through tableMake. After each creation
    ''' tableLoads runs and the whole scan starts over. Returns True only when a full pass finds no
    ''' difference; fewer tables in the original, a failed creation or an exception gives False.
    ''' </summary>
    Private Function tablesCompare() As Boolean

        Dim intRow As Integer

        tablesCompare = False

        Try

            ' Fewer tables in the original than in use marks it as older, and nothing is created.
            If gdvOriginal.RowCount < gdvComum.RowCount Then
                MsgBox("O banco de dados original está com uma versão anterior ao banco de dados em uso, não é possível atualizar!", MsgBoxStyle.Exclamation, "bd.net")
                Exit Function
            End If

            gbxStatus.Text = "Comparando tabelas ..."
            frmEvent()

' The label sits before the For, so the GoTo re-enters the loop at intRow 0 and RowCount is
' evaluated again.
VerificaNovamente:
            For intRow = 0 To gdvOriginal.RowCount - 1
                gbxStatus.Text = "Comparando tabela [" & gdvOriginal.GetRowCellDisplayText(intRow, "TABLE_NAME") & "] [" & intRow + 1 & " de " & gdvOriginal.RowCount & "] ..."
                frmEvent()

                ' UCase makes the test case-insensitive: Clientes and CLIENTES count as the same
                ' table.
                If UCase(gdvOriginal.GetRowCellDisplayText(intRow, "TABLE_NAME")) <> UCase(gdvComum.GetRowCellDisplayText(intRow, "TABLE_NAME")) Then
                    gbxStatus.Text = "Criando tabela [" & gdvOriginal.GetRowCellDisplayText(intRow, "TABLE_NAME") & "] ..."
                    frmEvent()

                    ' tableMake builds the table from row intRow of gdvOriginal, and tableLoads
                    ' runs before the jump so the next pass starts on the lists it yields.
                    If tableMake(intRow) Then
                        tableLoads()
                        GoTo VerificaNovamente
                    Else
                        MsgBox("Ocorreu um erro ao criar a tabela (" & gdvOriginal.GetRowCellDisplayText(intRow, "TABLE_NAME") & ")", MsgBoxStyle.Critical, "bd.net")
                        Exit Function
                    End If

                End If
            Next

            tablesCompare = True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns a primary-key column name of table tb, read through ogConexao, or an empty string
    ''' when there is no key, the query fails or the connection can't open. Only the first row is
    ''' read, so for a key of several columns just one name comes back. The filter is on table name
    ''' alone, with no schema.
    ''' </summary>
    Private Function fieldPrimary(ByVal tb As String) As String

        Dim dr As SqlDataReader

        fieldPrimary = ""

        Dim cn As New SqlConnection(ogConexao)
        Dim strSQL As String = "SELECT B.COLUMN_NAME FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS A, INFORMATION_SCHEMA.CONSTRAINT_COLUMN_USAGE B WHERE CONSTRAINT_TYPE = 'PRIMARY KEY' AND A.CONSTRAINT_NAME = B.CONSTRAINT_NAME AND A.TABLE_NAME = @tb"
        Dim cm As New SqlCommand(strSQL, cn)
        cm.Parameters.Add(New SqlParameter("@tb", tb))

        Try
            ' A timeout of 0 lets the command wait without limit.
            cm.CommandTimeout = 0
            cn.Open()

            dr = cm.ExecuteReader

            ' No row means no key. Exit Function still runs the Finally block, which releases the
            ' reader, command and connection.
            If dr.Read = False Then
                dr.Close()
                Exit Function
            End If

            fieldPrimary = dr.Item(0)

        Catch ex As Exception
            fieldPrimary = ""
        Finally
            ' The inner Try swallows cleanup errors, such as dr still being Nothing when Open or
            ' ExecuteReader failed.
            Try
                dr.Close()
                cm.Dispose()
                cn.Dispose()
                cn.Close()
            Catch ex As Exception

            End Try
        End Try

    End Function

    ''' <summary>
    ''' Returns the identity column of table tb, found with COLUMNPROPERTY's IsIdentity through
    ''' ogConexao, or an empty string when there is none or on any error. SQL Server allows one
    ''' identity column per table, so reading the first row is enough. Cleanup works the same way as
    ''' in fieldPrimary.
    ''' </summary>
    Private Function fieldIdentity(ByVal tb As String) As String

        Dim dr As SqlDataReader

        fieldIdentity = ""

        Dim cn As New SqlConnection(ogConexao)
        Dim strSQL As String = "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @tb AND COLUMNPROPERTY(object_id(TABLE_NAME), COLUMN_NAME, 'IsIdentity') = 1"
        Dim cm As New SqlCommand(strSQL, cn)
        cm.Parameters.Add(New SqlParameter("@tb", tb))

        Try
            cm.CommandTimeout = 0

            cn.Open()

            dr = cm.ExecuteReader

            If dr.Read = False Then
                dr.Close()
                Exit Function
            End If

            fieldIdentity = dr.Item(0)

        Catch ex As Exception
            fieldIdentity = ""
        Finally
            Try
                dr.Close()
                cm.Dispose()
                cn.Dispose()
                cn.Close()
            Catch ex As Exception

            End Try
        End Try

    End Function

    ''' <summary>
    ''' Builds and runs one ALTER TABLE ... ADD for the column at row of gdvOriginal_C, which must
    ''' already hold tb's columns from the original. The result is executeQuery's answer. An
    ''' exception shows its message and returns the default False.
    ''' </summary>
    Private Function fieldsMake(ByVal tb As String, ByVal row As Integer) As Boolean

        Dim strSQL As String
        Dim strSQLCampo As String
        Dim strIdentity As String
        Dim strPrimary As String
        Dim strPrimaryNome As String
        Dim strIsNullAble As String

        Try
            strSQL = "ALTER TABLE " & " [dbo].[" & tb & "] " & " ADD "

            ' strSQLCampo starts as Nothing, which VB string concatenation treats as empty.
            strSQLCampo += "[" & gdvOriginal_C.GetRowCellDisplayText(row, "COLUMN_NAME") & "] " & "[" & gdvOriginal_C.GetRowCellDisplayText(row, "DATA_TYPE") & "] "

            ' Only character types get a length (a maximum-size column reports -1, written MAX), and
            ' decimal types their precision and scale. Types outside these cases get neither a
            ' length nor a default.
            Select Case UCase(gdvOriginal_C.GetRowCellDisplayText(row, "DATA_TYPE"))
                Case "NVARCHAR", "CHAR", "VARCHAR"
                    strSQLCampo += "(" & Replace(gdvOriginal_C.GetRowCellDisplayText(row, "CHARACTER_MAXIMUM_LENGTH"), "-1", "MAX") & ")"

                    If gdvOriginal_C.GetRowCellDisplayText(row, "COLUMN_DEFAULT") <> "" Then
                        ' The default is copied verbatim from COLUMN_DEFAULT, which SQL Server
                        ' stores with its parentheses, such as ((0)).
                        strSQLCampo += " DEFAULT " & gdvOriginal_C.GetRowCellDisplayText(row, "COLUMN_DEFAULT")
                    End If

                Case "BIGINT", "INT", "NUMERIC", "DECIMAL"
                    If UCase(gdvOriginal_C.GetRowCellDisplayText(row, "DATA_TYPE")) = "NUMERIC" Or UCase(gdvOriginal_C.GetRowCellDisplayText(row, "DATA_TYPE")) = "DECIMAL" Then
                        ' Precision and scale are copied as stored, e.g. 18 and 2 give [decimal]
                        ' (18, 2).
                        strSQLCampo += "(" & gdvOriginal_C.GetRowCellDisplayText(row, "NUMERIC_PRECISION") & ", " & gdvOriginal_C.GetRowCellDisplayText(row, "NUMERIC_SCALE") & ")"
                    End If
                    strPrimary = fieldPrimary(tb)
                    ' The key clause is held in strPrimaryNome and appended only after the NULL
                    ' text, so it ends the statement. A key on a column outside this Case gets no
                    ' clause.
                    If Not strPrimary = "" And UCase(gdvOriginal_C.GetRowCellDisplayText(row, "COLUMN_NAME")) = UCase(strPrimary) Then
                        strPrimaryNome = " PRIMARY KEY ( [" & strPrimary & "] )"
                    End If

                    strIdentity = fieldIdentity(tb)
                    If Not strIdentity = "" And UCase(gdvOriginal_C.GetRowCellDisplayText(row, "COLUMN_NAME")) = UCase(strIdentity) Then
                        strSQLCampo += " IDENTITY (1, 1) "
                    End If

                    If gdvOriginal_C.GetRowCellDisplayText(row, "COLUMN_DEFAULT") <> "" Then
                        strSQLCampo += " DEFAULT " & gdvOriginal_C.GetRowCellDisplayText(row, "COLUMN_DEFAULT")
                    End If

                Case "DATETIME"
                    If gdvOriginal_C.GetRowCellDisplayText(row, "COLUMN_DEFAULT") <> "" Then
                        strSQLCampo += " DEFAULT " & gdvOriginal_C.GetRowCellDisplayText(row, "COLUMN_DEFAULT")
                    End If

                Case "BIT"

                    If gdvOriginal_C.GetRowCellDisplayText(row, "COLUMN_DEFAULT") <> "" Then
                        strSQLCampo += " DEFAULT " & gdvOriginal_C.GetRowCellDisplayText(row, "COLUMN_DEFAULT")
                    End If

            End Select

            ' Trim and UCase let padding or lower case in IS_NULLABLE still match NO.
            strIsNullAble = UCase(gdvOriginal_C.GetRowCellDisplayText(row, "IS_NULLABLE")).Trim

            ' SQL Server adds a NOT NULL column to a table that holds rows only with a default, so
            ' one that gets neither a default nor the key here is added as NULL. An identity column
            ' is always made NOT NULL, even when the original reports it as nullable.
            If strIsNullAble = "NO" And (InStr(strSQLCampo, " DEFAULT ") > 0 Or strPrimaryNome <> "") Then
                strSQLCampo += " NOT NULL,"
            Else
                If strIdentity = "" Or Not gdvOriginal_C.GetRowCellDisplayText(row, "COLUMN_NAME") = strIdentity Then
                    strSQLCampo += " NULL,"
                Else
                    strSQLCampo += " NOT NULL,"
                End If
            End If

            ' Mid drops the trailing comma. For an INT identity key Id that is NOT NULL with no
            ' default, this gives: ALTER TABLE  [dbo].[T]  ADD [Id] [int]  IDENTITY (1, 1)  NOT
            ' NULL PRIMARY KEY ( [Id] ).
            strSQL += Mid(strSQLCampo, 1, strSQLCampo.Length - 1) & strPrimaryNome

            If executeQuery(strSQL, False) Then
                fieldsMake = True
            Else
                fieldsMake = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Creates the table at row of gdvOriginal with one CREATE TABLE built from the original's
    ''' column rows, then adds its primary key with a separate ALTER TABLE. Unlike fieldsMake, every
    ''' column type may get its default, and NOT NULL is written whenever the original says NO.
    ''' Returns True only when every statement succeeds.
    ''' </summary>
    Private Function tableMake(ByVal row As Integer) As Boolean

        Dim intCont As Integer
        Dim strSQL As String
        Dim strSQLCampos As String
        Dim strCreateIDENTITY As String
        Dim strPKIdentity As String

        tableMake = False

        Try

            ' The table name goes in as a literal with single quotes doubled, so Item's becomes
            ' 'Item''s'. gdcOriginal_C is refilled here, replacing whatever column list it held.
            If loadGrid(gdcOriginal_C, ogConexao, "SELECT * FROM INFORMATION_SCHEMA.Columns WHERE TABLE_NAME = '" & Replace(gdvOriginal.GetRowCellDisplayText(row, "TABLE_NAME"), "'", "''") & "'") Then
                strSQL = "CREATE TABLE" & " [dbo].[" & gdvOriginal.GetRowCellDisplayText(row, "TABLE_NAME") & "] " & "( "
            Else
                tableMake = False
                Exit Function
            End If

            ' Example: Id int identity NOT NULL and Nome varchar(50) nullable give CREATE TABLE
            ' [dbo].[T] ( [Id] [int]  IDENTITY (1, 1)  Not NULL,[Nome] [varchar] (50) NULL)  .
            For intCont = 0 To gdvOriginal_C.RowCount - 1
                strSQLCampos += "[" & gdvOriginal_C.GetRowCellDisplayText(intCont, "COLUMN_NAME") & "] "
                strSQLCampos += "[" & gdvOriginal_C.GetRowCellDisplayText(intCont, "DATA_TYPE") & "] "
                Select Case UCase(gdvOriginal_C.GetRowCellDisplayText(intCont, "DATA_TYPE"))
                    Case "NVARCHAR", "CHAR", "VARCHAR"
                        strSQLCampos += "(" & Replace(gdvOriginal_C.GetRowCellDisplayText(intCont, "CHARACTER_MAXIMUM_LENGTH"), "-1", "MAX") & ")"
                    Case "DECIMAL", "NUMERIC"
                        strSQLCampos += "(" & gdvOriginal_C.GetRowCellDisplayText(intCont, "NUMERIC_PRECISION") & ", " & gdvOriginal_C.GetRowCellDisplayText(intCont, "NUMERIC_SCALE") & ")"
                    ' Only BIGINT and INT are checked for identity here, while fieldsMake also
                    ' checks NUMERIC and DECIMAL.
                    Case "BIGINT", "INT"
                        ' fieldIdentity is queried once for each integer column, and
                        ' strCreateIDENTITY keeps its last answer for the later columns' NULL
                        ' choice.
                        strCreateIDENTITY = fieldIdentity(gdvOriginal.GetRowCellDisplayText(row, "TABLE_NAME"))
                        If Not strCreateIDENTITY = "" And UCase(gdvOriginal_C.GetRowCellDisplayText(intCont, "COLUMN_NAME")) = UCase(strCreateIDENTITY) Then
                            strSQLCampos += " IDENTITY (1, 1) "
                            ' The key name is fetched only when an identity column is found, and
                            ' it waits in strPKIdentity until the table exists.
                            strPKIdentity = fieldPrimary(gdvOriginal.GetRowCellDisplayText(row, "TABLE_NAME"))
                        End If
                End Select
                If gdvOriginal_C.GetRowCellDisplayText(intCont, "COLUMN_DEFAULT") <> "" Then
                    strSQLCampos += " DEFAULT " & gdvOriginal_C.GetRowCellDisplayText(intCont, "COLUMN_DEFAULT")
                End If
                Select Case UCase(gdvOriginal_C.GetRowCellDisplayText(intCont, "IS_NULLABLE"))
                    Case "NO"
                        strSQLCampos += " Not NULL,"
                    Case Else
                        If strCreateIDENTITY = "" Or Not UCase(gdvOriginal_C.GetRowCellDisplayText(intCont, "COLUMN_NAME")) = UCase(strCreateIDENTITY) Then
                            strSQLCampos += " NULL,"
                        Else
                            strSQLCampos += " Not NULL,"
                        End If
                End Select
            Next

            ' Mid removes the comma after the last column. With no column rows, strSQLCampos is
            ' Nothing, .Length throws, and the Catch leaves the result False.
            strSQL += Mid(strSQLCampos, 1, strSQLCampos.Length - 1)
            strSQL += ")  "

            If Not executeQuery(strSQL, False) Then
                tableMake = False
                Exit Function
            End If

            ' strPKIdentity is set only when an identity column was found, so tables without one
            ' keep the columns exactly as created. The primary key goes on the original's key
            ' column, which keeps its type and place.
            If Trim(strPKIdentity) <> "" Then
                If Not executeQuery("ALTER TABLE [dbo].[" & gdvOriginal.GetRowCellDisplayText(row, "TABLE_NAME") & "] ADD PRIMARY KEY ( [" & strPKIdentity & "] )", False) Then
                    tableMake = False
                    Exit Function
                End If

            End If

            tableMake = True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns the definition of procedure nome read through sp_helptext on ogConexao, joining its
    ''' rows in order with nothing added between them. The call is logged through logbd first.
    ''' Errors are rethrown instead of shown, so the caller's Catch handles them.
    ''' </summary>
    Private Function textoStored(ByVal nome As String) As String

        Dim cn As New SqlConnection(ogConexao)
        Dim dr As SqlDataReader
        Dim cm As New SqlCommand("sp_helptext", cn)
        cm.CommandType = CommandType.StoredProcedure
        cm.Parameters.Add(New SqlParameter("@objname", nome))
        cm.CommandTimeout = 0

        Try
            logbd("sp_helptext " & nome, False)
            cn.Open()
            cm.ExecuteNonQuery()
            dr = cm.ExecuteReader
            Do While dr.Read
                textoStored += dr.Item(0)
            Loop
            ' Replace is case-sensitive here and matches only the bracketed literal, so
            ' unbracketed mentions of that name are left unchanged.
            textoStored = Replace(textoStored, "[" & "SELLERIONET" & "]", "[" & bancoConfig & "]")
            Exit Function
        Catch ex As Exception
            Throw ex
        Finally
            ' dr is checked because no reader exists when Open or execution failed.
            If dr IsNot Nothing Then dr.Close()
            cm.Dispose()
            cn.Dispose()
            cn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Fills GridControl5 through loadGrid with the distinct names of procedures (sysobjects type
    ''' 'P') read through ogConexao. Returns loadGrid's answer, or False after showing an exception.
    ''' </summary>
    Private Function loadStored() As Boolean

        loadStored = False

        Try
            If loadGrid(GridControl5, ogConexao, _
                        "SELECT DISTINCT(so.name) " & _
                        "FROM sysobjects so " & _
                        "WHERE so.type ='P'") Then
                loadStored = True
            Else
                loadStored = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Recreates the procedures listed in GridView9 once loadStored succeeds. For each one, the
    ''' text is read with textoStored, the dbo procedure of that name is dropped if present, and the
    ''' text is run through executeQuery. The drop's result is ignored. The marker file is deleted
    ''' and True is returned only when the loop finishes; an exception shows its message and returns
    ''' False.
    ''' </summary>
    Private Function ajustaStoreds() As Boolean

        Dim intRow As Integer

        ajustaStoreds = False

        Try

            intRow = 0

            If Not loadStored() Then
                ajustaStoreds = False
                Exit Function
            End If

            For intRow = 0 To GridView9.RowCount - 1
                ' Same progress scheme as fieldsCompare: with 3 procedures, index 1 gives 1 / 2 *
                ' 100 = 50.
                If GridView9.RowCount - 1 = 0 Then
                    pbStatus.Position = 100
                Else
                    pbStatus.Position = CInt(intRow / (GridView9.RowCount - 1) * 100)
                End If
                gbxStatus.Text = "Checando stored procedures [" & GridView9.GetRowCellDisplayText(intRow, "name") & "] [" & intRow + 1 & " de " & GridView9.RowCount & "] ..."
                frmEvent()

                ' UCase makes the prefix tests case-insensitive, so dt_x, SysLog and **tmp are
                ' skipped while SP_X is recreated.
                If Not Mid(UCase(GridView9.GetRowCellDisplayText(intRow, "name")), 1, 3) = "DT_" And Not Mid(UCase(GridView9.GetRowCellDisplayText(intRow, "name")), 1, 3) = "SYS" And Not Mid(UCase(GridView9.GetRowCellDisplayText(intRow, "name")), 1, 2) = "**" Then
                    ' The text is read before the drop, so a procedure whose text can't be read is
                    ' kept. The drop runs before the CREATE, which would fail while a procedure of
                    ' that name still exists; a failed CREATE ends with False.
                    Dim strTexto As String = textoStored(GridView9.GetRowCellDisplayText(intRow, "name"))
                    executeQuery("if exists (select * from dbo.sysobjects where id = object_id(N'[dbo].[" & GridView9.GetRowCellDisplayText(intRow, "name") & "]') and OBJECTPROPERTY(id, N'IsProcedure') = 1) drop procedure [dbo].[" & GridView9.GetRowCellDisplayText(intRow, "name") & "]", False)
                    If Not executeQuery(strTexto, False) Then Exit Function
                End If
            Next

            ' Reached only when no procedure failed, since a failed CREATE exits before this
            ' point.
            If System.IO.File.Exists("C:\Ms\SelleRioNet\novainstalacao.txt") Then
                Kill("C:\Ms\SelleRioNet\novainstalacao.txt")
            End If

            ajustaStoreds = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

#End Region

End Class
