<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Jobs 1 and 3 to 17: the program runs its update by itself against the SQL Server stand-in and ends;
' the databases and files are then read back.
Public Class EndToEndTests
    ''' <summary>
    ''' Each setting sits on its own line joined by vbLf, and [Ajuste BD] is the last section, so
    ''' text a test appends without a new header, such as Backup=1, lands in [Ajuste BD]. Banco=LOJA
    ''' is the database that the Loja connection below opens.
    ''' </summary>
    Private Const StoreConfig As String = "[Rede Local]" & vbLf & "Banco=LOJA" & vbLf & "Usuario=sa" & vbLf & "Senha=sa" & vbLf &
        "[Dados do Cliente]" & vbLf & "Loja=1" & vbLf & "[Cadastros]" & vbLf & "Produtos=0" & vbLf & "[Ajuste BD]" & vbLf & "Timer=1" & vbLf
    ''' <summary>
    ''' Both connections use the default server "(local)". Original only opens after the reference
    ''' has been attached again further down.
    ''' </summary>
    Private ReadOnly Loja As String = Connection("LOJA")
    Private ReadOnly Original As String = Connection("SELLERIONET ORIGINAL")

    ''' <summary>
    ''' The four fields come back in the order DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, IS_NULLABLE,
    ''' COLUMN_DEFAULT, which the ItemArray comparisons below follow. When the column does not exist
    ''' the result is Nothing, which Assert.NotNull relies on. The names are put inside quotes, so
    ''' they must not hold a single quote.
    ''' </summary>
    Private Function Column(ByVal cn As String, ByVal table As String, ByVal name As String) As DataRow
        Dim rows As DataTable = Query(cn, "SELECT DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, IS_NULLABLE, COLUMN_DEFAULT FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '" & table & "' AND COLUMN_NAME = '" & name & "'")
        Return If(rows.Rows.Count = 0, Nothing, rows.Rows(0))
    End Function

    ''' <summary>
    ''' Gives {precision, scale}, for example {10, 2} for a decimal(10,2) column. Unlike Column, a
    ''' missing column throws at Rows(0), and a non-numeric column throws because CInt cannot
    ''' convert DBNull.
    ''' </summary>
    Private Function Numeric(ByVal cn As String, ByVal table As String, ByVal name As String) As Integer()
        Return Query(cn, "SELECT NUMERIC_PRECISION, NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '" & table & "' AND COLUMN_NAME = '" & name & "'").Rows(0).ItemArray.Select(Function(v) CInt(v)).ToArray()
    End Function

    ''' <summary>
    ''' The brackets let names with spaces and accents, such as "Configurações Geral", pass as they
    ''' stand.
    ''' </summary>
    Private Function Count(ByVal cn As String, ByVal table As String) As Integer
        Return CInt(Scalar(cn, "SELECT COUNT(*) FROM [" & table & "]"))
    End Function

    ''' <summary>
    ''' True only for exactly one match, so a name found in two schemas also gives False.
    ''' </summary>
    Private Function HasTable(ByVal cn As String, ByVal table As String) As Boolean
        Return CInt(Scalar(cn, "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = '" & table & "'")) = 1
    End Function

    ''' <summary>
    ''' sp_helptext returns the definition as rows of text. Joining them with no separator rebuilds
    ''' the whole text, so Contains can search across the rows.
    ''' </summary>
    Private Function ProcedureText(ByVal cn As String, ByVal name As String) As String
        Return String.Concat(Query(cn, "EXEC sp_helptext '" & name & "'").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
    End Function

    <Fact>
    Public Sub TheUpdateBringsProductionUpToTheReferenceAndEnds()
        ' Backup=1 turns on the backup checked below. Caminho under [TEF Dedicado] is the second
        ' path expected in Configurações Periféricos.
        Using store As New StoreRun(StoreConfig & "Backup=1" & vbLf & "[TEF Dedicado]" & vbLf & "Caminho=C:\TEF_DED\" & vbLf)
            Dim folder As String = store.Folder
            ' With True, both the reference and the LOJA production database are made, along with
            ' the printer photos and novainstalacao.txt, whose removal is checked below.
            PrepareStore(folder, True)
            ' Mono starts "C:\Ms\..." as /Ms/...; the file checked for is the one in the working folder.
            Dim marker As String = "#!/bin/sh" & vbLf & "test -e 'C:\Ms\Sellerionet\Comando.txt' && echo after > ConfigData.txt || echo before > ConfigData.txt" & vbLf
            ' The script writes "before" while Comando.txt, the command log read at the end, does
            ' not yet exist. So "before" proves the date tool ran ahead of any logged command.
            File.WriteAllText(InFolder(folder, "C:\Ms\SelleRioNet\ConfigDataWindowsBDNet.exe"), marker)
            Directory.CreateDirectory("/Ms/SelleRioNet")
            File.WriteAllText("/Ms/SelleRioNet/ConfigDataWindowsBDNet.exe", marker)
            ' Without the execute bit the shell could not run the script.
            Run("chmod", "+x /Ms/SelleRioNet/ConfigDataWindowsBDNet.exe")
            ' The file starts empty, so matching the reference's bytes afterwards shows the
            ' program copied over it.
            Dim zerado As String = InFolder(folder, "C:\Ms\ProjetosNet\MisterChefNet\SQL Zerado\MISTERCHEFNET.MDF")
            File.WriteAllText(zerado, "")
            ' 10: the program lists the folder of that whole name and opens the flat names beside it; LJ0703 has no flat report.
            Dim reports As String = InFolder(folder, "C:\Ms\SelleRioNet\Dados\Fechamentos\Impressos\")
            Directory.CreateDirectory(reports)
            ' Each report gets an empty file inside the folder so that it is listed. LJ0701 and
            ' LJ0702 also get a flat file holding "fechamento " and the name, which is read back
            ' out of the zip.
            For Each report As String In {"LJ0701", "LJ0702", "LJ0703"}
                File.WriteAllText(reports & "/" & report & ".txt", "")
                If report <> "LJ0703" Then File.WriteAllText(reports & report & ".txt", "fechamento " & report)
            Next
            ' Return presses the default button in every box, which answers Yes to the price
            ' question. 600 is the limit in seconds before RunProgram kills the program and
            ' throws.
            Dim boxes As Dictionary(Of String, Integer) = RunProgram(folder, "Return", 600)
            ' The script lies outside the working folder, so it is removed here so that later
            ' tests do not run it.
            File.Delete("/Ms/SelleRioNet/ConfigDataWindowsBDNet.exe")
            ' 16: the cleaned reference went to the SQL Zerado folder.
            Assert.Equal(File.ReadAllBytes(InFolder(folder, "C:\Ms\SelleRioNet\Dados\Original\SELLERIONET.MDF")), File.ReadAllBytes(zerado))

            ' 1, 11 and 16: automatic mode ran the date setting first, asked the price question once, ended.
            Assert.Equal("before", File.ReadAllText(InFolder(folder, "ConfigData.txt")).Trim())
            ' No stop box and no error box, and exactly one question box.
            Assert.Equal(0, boxes("AjustaBD") + boxes("bd.net"))
            Assert.Equal(1, boxes("SelleRioNet"))
            ' 4: the backup holds production as it was before the update.
            Execute(Connection("master"), "EXEC sp_attach_db 'ANTES', 'C:\Ms\SelleRioNet\Backup\AjusteBD.bak', 'C:\Ms\SelleRioNet\Dados\SELLERIONET_log.LDF'")
            ' ANTES lacks the table the update adds and still has the one it drops, so it holds
            ' production from before the update.
            Assert.False(HasTable(Connection("ANTES"), "Cartoes Presente"))
            Assert.True(HasTable(Connection("ANTES"), "Hardlocks"))
            ' The Original connection fails until this attach, since the program detached the
            ' reference.
            Execute(Connection("master"), "EXEC sp_attach_db 'SELLERIONET ORIGINAL', 'C:\Ms\SelleRioNet\Dados\Original\SELLERIONET.MDF', 'C:\Ms\SelleRioNet\Dados\Original\SELLERIONET_log.LDF'")
            ' 5 (the program detached the reference when it ended): the reference keeps its kept tables' rows and loses the others'; Hardlocks is gone.
            Assert.Equal(1, Count(Original, "Configurações Geral"))
            Assert.Equal(2, Count(Original, "IBGE UF"))
            Assert.Equal(1, Count(Original, "CFOP"))
            Assert.Equal(0, Count(Original, "Estoque"))
            Assert.Equal(0, Count(Original, "Recebimentos"))
            Assert.False(HasTable(Original, "Hardlocks"))
            Assert.False(HasTable(Loja, "Hardlocks"))
            ' 6: the reference-only tables, the identity key keeping its type; a key apart from the identity column.
            For Each table As String() In {({"Cartoes Presente", "Código", "Código"}), ({"Vales Troca", "Controle", "Número"})}
                Assert.True(HasTable(Loja, table(0)))
                ' COLUMNPROPERTY gives 1 when the column is an identity column.
                Assert.Equal(1, CInt(Scalar(Loja, "SELECT COLUMNPROPERTY(object_id('" & table(0) & "'), '" & table(1) & "', 'IsIdentity')")))
                Assert.Equal("int", Column(Loja, table(0), table(1))("DATA_TYPE"))
                ' Joining the constraint list with its column usage on the constraint name gives
                ' the primary key's column. Scalar takes the first row, so only one column of a
                ' composite key would be compared.
                Assert.Equal(table(2), CStr(Scalar(Loja, "SELECT B.COLUMN_NAME FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS A, INFORMATION_SCHEMA.CONSTRAINT_COLUMN_USAGE B WHERE CONSTRAINT_TYPE = 'PRIMARY KEY' AND A.CONSTRAINT_NAME = B.CONSTRAINT_NAME AND A.TABLE_NAME = '" & table(0) & "'")))
            Next
            ' In Column's order: nvarchar of length 60, NOT NULL, default ('').
            Assert.Equal({"nvarchar", 60, "NO", "('')"}, Column(Loja, "Cartoes Presente", "Nome").ItemArray)
            Assert.Equal("((0))", Column(Loja, "Cartoes Presente", "Valor")("COLUMN_DEFAULT"))
            Assert.Equal({10, 2}, Numeric(Loja, "Vales Troca", "Valor"))
            ' A length of -1 is how INFORMATION_SCHEMA shows a max-length type such as
            ' nvarchar(max).
            Assert.Equal(-1, Column(Loja, "Vales Troca", "Observação")("CHARACTER_MAXIMUM_LENGTH"))
            ' 7: the reference-only columns; a NOT NULL one without a default goes into the filled table as NULL.
            Assert.Equal({"nvarchar", 30, "NO", "('')"}, Column(Loja, "Estoque", "Código Barras").ItemArray)
            Assert.Equal({10, 3}, Numeric(Loja, "Estoque", "Peso"))
            Assert.Equal(-1, Column(Loja, "Estoque", "Descrição")("CHARACTER_MAXIMUM_LENGTH"))
            ' Unidade is that column. It arrives nullable with no default, so the rows already in
            ' Estoque need no value.
            Assert.Equal({"nvarchar", 5, "YES", DBNull.Value}, Column(Loja, "Estoque", "Unidade").ItemArray)
            ' 8: the reference-owned rows.
            Assert.Equal({"Rio de Janeiro", "São Paulo"}, Query(Loja, "SELECT [Nome UF] FROM [IBGE UF] ORDER BY [Codigo IBGE]").Rows.Cast(Of DataRow).Select(Function(r) r(0)).ToArray())
            ' 9: corrections.
            Assert.Equal({"SANGRIA DINHEIRO", 50D, 50D}, Query(Loja, "SELECT * FROM [Caixa]").Rows(0).ItemArray)
            Assert.Equal(250D, CDec(Scalar(Loja, "SELECT [Valor Total] FROM [Recebimentos] WHERE [Tipo Pagamento] = 'DINHEIRO'")))
            Assert.Equal(50D, CDec(Scalar(Loja, "SELECT [Valor Líquido] FROM [Recebimentos] WHERE [Tipo Pagamento] = 'SANGRIA DINHEIRO'")))
            Assert.Equal(1, CInt(Scalar(Loja, "SELECT COUNT(*) FROM [Recebimentos] WHERE [Tipo Pagamento] = 'ASSINADA'")))
            Assert.Equal("ASSINADA", CStr(Scalar(Loja, "SELECT [Tipo Pagamento] FROM [Conciliação de Caixa]")))
            Assert.Equal("money", Column(Loja, "Cotação de Preços", "Preço Fornecedor4")("DATA_TYPE"))
            ' The value survives the change of type to money.
            Assert.Equal(12.5D, CDec(Scalar(Loja, "SELECT [Preço Fornecedor4] FROM [Cotação de Preços] WHERE [Controle] = 1")))
            Assert.NotNull(Column(Loja, "Produto", "Nº NFD"))
            Assert.NotNull(Column(Original, "Produto", "Nº NFD"))
            Assert.Equal(500, Column(Loja, "CFOP", "Nome CFOP")("CHARACTER_MAXIMUM_LENGTH"))
            Assert.True(Directory.Exists(InFolder(folder, "C:\Ms\SelleRioNet\Dados\Clientes\Historico")))
            ' 11: defaults, touch order after the subgroup's highest, Yes to the price lock, config fields, seeded table.
            Assert.Equal({13, 14}, Query(Loja, "SELECT [Ordem Touch] FROM [Estoque] WHERE [Código Produto] IN (3, 2) ORDER BY [Código Produto] DESC").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray())
            ' Two locked rows come from the Yes that Return gave to the price question.
            Assert.Equal(2, CInt(Scalar(Loja, "SELECT COUNT(*) FROM [Estoque] WHERE [Bloquear Preço] = 1")))
            ' MIN skips NULLs, so this shows that no value sorts below T, not that every row has
            ' one.
            Assert.Equal("T", CStr(Scalar(Loja, "SELECT MIN([IAT]) FROM [Estoque]")))
            Assert.Equal(True, CBool(Scalar(Loja, "SELECT [Bloqueia Produto] FROM [Configurações Controles]")))
            Assert.Equal(2, Count(Loja, "Tabelas Copiar Local"))
            Assert.Equal({"C:\TEF_DIAL\", "C:\TEF_DED\"}, Query(Loja, "SELECT [Caminho TEF Discado], [Caminho TEF Dedicado] FROM [Configurações Periféricos]").Rows(0).ItemArray)
            ' 12: the reference's procedure, aimed at the production database.
            Assert.Contains("[LOJA].dbo.[Produto]", ProcedureText(Loja, "Vendas_Loja"))
            Assert.False(File.Exists(InFolder(folder, "C:\Ms\SelleRioNet\novainstalacao.txt")))
            ' 13: an empty configuration table is seeded, a filled one kept.
            Assert.Equal("Loja Modelo", CStr(Scalar(Loja, "SELECT [Nome Loja] FROM [Configurações Geral]")))
            Assert.Equal(5, CInt(Scalar(Loja, "SELECT [Mesas] FROM [Configurações Balcão]")))
            ' 14: the thirteen printer models in both databases, with their photos.
            Assert.Equal(13, Count(Loja, "ImpressorasCodigos"))
            Assert.Equal(13, Count(Original, "ImpressorasCodigos"))
            ' PrepareStore puts the model's index in the third byte, so each photo differs, and a
            ' model given another model's photo would fail here.
            Assert.Equal(File.ReadAllBytes(InFolder(folder, ImagesFolder & "EpsonTM200.jpg")), Scalar(Loja, "SELECT [Foto] FROM [ImpressorasCodigos] WHERE [Modelo Impressora] = 'EPSON TM200'"))
            ' 10: each report zipped under its name alone, opening with the password only, and deleted; no report, no zip.
            For Each report As String In {"LJ0701", "LJ0702"}
                ' The zip sits beside the flat file, under the same whole name with .zip in place
                ' of .txt.
                Using zip As New ZipFile(reports & report & ".zip")
                    Assert.Equal(1L, zip.Count)
                    Assert.Equal(report & ".txt", zip(0).Name)
                    ' Reading without the password must fail. Only after Password is set does the
                    ' entry give back the text written above.
                    Assert.ThrowsAny(Of Exception)(Function() New StreamReader(zip.GetInputStream(zip(0))).ReadToEnd())
                    zip.Password = AjustaBD.Modulo.zipConfig
                    Assert.Equal("fechamento " & report, New StreamReader(zip.GetInputStream(zip(0))).ReadToEnd())
                End Using
                Assert.False(File.Exists(reports & report & ".txt"))
            Next
            ' LJ0703 had only its listed file and no flat one, so no zip is made for it.
            Assert.False(File.Exists(reports & "LJ0703.zip"))
            ' 17: the logs.
            Assert.Contains("DELETE FROM [IBGE UF]", File.ReadAllText(InFolder(folder, "C:\Ms\Sellerionet\Comando.txt")))
            Assert.Contains("Invalid column name 'Gravar em Moviment'.", File.ReadAllText(InFolder(folder, "C:\Ms\Sellerionet\errobdnet.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub AMissingProductionDatabaseIsCopiedFromTheOriginalAndAttached()
        Using store As New StoreRun(StoreConfig)
            Dim folder As String = store.Folder
            PrepareStore(folder, False)
            ' With no production database, PrepareStore makes only the reference. The n key
            ' answers No to every box.
            Dim boxes As Dictionary(Of String, Integer) = RunProgram(folder, "n", 600)
            Assert.Equal(0, boxes("AjustaBD") + boxes("bd.net"))
            Assert.True(File.Exists(InFolder(folder, "C:\Ms\SelleRioNet\Dados\SELLERIONET.MDF")))
            Assert.Equal(2, Count(Loja, "Tabelas Copiar Local"))
            ' 11: No to the price question leaves prices free.
            Assert.Equal(1, boxes("SelleRioNet"))
            ' Scalar reads only the first row of Estoque.
            Assert.Equal(False, CBool(Scalar(Loja, "SELECT [Bloquear Preço] FROM [Estoque]")))
        End Using
    End Sub

    <Fact>
    Public Sub AFailedBackupAsksAndNoEndsBeforeAnyChange()
        Using store As New StoreRun(StoreConfig & "Backup=1" & vbLf)
            Dim folder As String = store.Folder
            PrepareStore(folder, True)
            ' A folder in place of the backup file keeps the backup from being written. The one
            ' stop box is answered with n.
            Directory.CreateDirectory(InFolder(folder, "C:\Ms\SelleRioNet\Backup\AjusteBD.bak"))
            Dim boxes As Dictionary(Of String, Integer) = RunProgram(folder, "n", 600)
            Assert.Equal(1, boxes("bd.net"))
            ' Hardlocks is still there and the new table is missing, so nothing changed before the
            ' program stopped.
            Assert.True(HasTable(Loja, "Hardlocks"))
            Assert.False(HasTable(Loja, "Cartoes Presente"))
        End Using
    End Sub

    <Fact>
    Public Sub AReferenceWithFewerTablesStopsTheUpdate()
        Using store As New StoreRun(StoreConfig)
            Dim folder As String = store.Folder
            PrepareStore(folder, True)
            ' These three tables exist in production only, which gives the reference fewer tables
            ' than production.
            Execute(Loja, "CREATE TABLE [Mesas Local] ([Mesa] int NULL)" & vbLf & "CREATE TABLE [Garçons Local] ([Nome] nvarchar(50) NULL)" & vbLf & "CREATE TABLE [Caixas Local] ([Caixa] int NULL)")
            Dim boxes As Dictionary(Of String, Integer) = RunProgram(folder, "Return", 600)
            Assert.Equal(1, boxes("bd.net"))
            Assert.False(HasTable(Loja, "Cartoes Presente"))
        End Using
    End Sub

    <Fact>
    Public Sub TheDedicatedServerGetsTheSameUpdate()
        Using store As New StoreRun(StoreConfig & "[Rede]" & vbLf & "Dedicado=1" & vbLf & "Servidor=127.0.0.2" & vbLf & "Banco=LOJADED" & vbLf & "Usuario=sa" & vbLf & "Senha=segredo" & vbLf, "127.0.0.1:1433", "127.0.0.2:1433=DEDICADO")
            Dim folder As String = store.Folder
            PrepareStore(folder, True)
            ' The file names have no folder, so the files are made wherever the server chooses.
            MakeDatabase("LOJADED", "DEDICADO.MDF", "DEDICADO_log.LDF", "127.0.0.2", "common.sql", "production.sql")
            ' The dedicated pass repeats jobs 6 to 14, not the Hardlocks drop of job 5.
            Execute(Connection("LOJADED", "127.0.0.2"), "DROP TABLE [Hardlocks]")
            ' The main server gets a link to the dedicated one ahead of the run.
            Execute(Connection("master"), "EXEC sp_addlinkedserver '127.0.0.2'")
            ' The limit is raised to 900 seconds because the update runs twice.
            Dim boxes As Dictionary(Of String, Integer) = RunProgram(folder, "Return", 900)
            Dim dedicado As String = Connection("LOJADED", "127.0.0.2")
            Assert.Equal(0, boxes("AjustaBD") + boxes("bd.net"))
            Assert.True(HasTable(dedicado, "Cartoes Presente"))
            Assert.NotNull(Column(dedicado, "Estoque", "Código Barras"))
            Assert.Equal(2, Count(dedicado, "IBGE UF"))
            Assert.Contains("[LOJADED].dbo.[Produto]", ProcedureText(dedicado, "Vendas_Loja"))
            ' The dedicated server must list a link back to this machine, with case ignored on
            ' both sides.
            Assert.Contains(MainServer.ToUpperInvariant(), Query(dedicado, "sp_linkedservers").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)).ToUpperInvariant()))
            ' The main server's last deliveries moved to the dedicated one.
            Assert.Equal(2, Count(dedicado, "Entrega Ultimo Pedido"))
            Assert.Equal(0, Count(Loja, "Entrega Ultimo Pedido"))
            ' 17: the linked server's password is masked in the command log.
            Dim log As String = File.ReadAllText(InFolder(folder, "C:\Ms\Sellerionet\Comando.txt"))
            Assert.Contains("sp_addlinkedsrvlogin", log)
            ' The config password must not appear in the log; four asterisks stand in its place.
            Assert.Contains("'****'", log)
            Assert.DoesNotContain("segredo", log)
        End Using
    End Sub
End Class
