' Drives an automated update of the production SQL Server database against a reference copy
' attached as SELLERIONET ORIGINAL. Loading the form either arms Timer1 or shows btnBegin, and
' both paths lead to start. start backs up the production base, reattaches and compacts the
' reference base and lists its tables. It then loops over the production database, and at most
' once more over a dedicated server's database, comparing tables and fields, correcting them,
' reloading reference tables and adjusting stored procedures and settings. loadGrid fills the grid
' controls that hold the table and column lists. The connection strings lcConexao and ogConexao
' and the names bancoConfig and sourceConfig are shared state that start rewrites between passes.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.IO

Partial Public Class Frm_Ajusta_BD
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Private Sub Frm_Ajusta_BD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        frmLoad()
    End Sub

    ''' <summary>
    ''' Resets the progress bar and status caption, then picks the mode from the "Ajuste BD"/"Timer"
    ''' setting, which defaults to "1". With "1", Timer1 is enabled and btnBegin is hidden, so only
    ''' the timer starts the run. Any other value leaves the timer off and waits for the button.
    ''' </summary>
    Private Sub frmLoad()
        Try
            pbStatus.Position = 0
            gbxStatus.Text = "Atualizando banco de dados"
            frmEvent()
            'Se o Timer estiver habilitado...
            If ComCls.ReadConfig("Ajuste BD", "Timer", "1", ComCls.arqConfig) = "1" Then
                'habilita e não permite alterações nas opções
                Timer1.Enabled = True
                btnBegin.Visible = False
            Else
                Timer1.Enabled = False
                btnBegin.Visible = True
            End If

        Catch ex As Exception
            'mostra a mensagem de erro
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub btnBegin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBegin.Click
        start()
    End Sub
#End Region

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' The timer is disabled before the long synchronous work so that no further tick can
        ' re-enter start, including after start catches an exception and returns to the form.
        Timer1.Enabled = False
        ' Port setup for the two SQL instance names and the Windows date adjustment run only in
        ' timer mode. A run started from btnBegin goes straight to start without them.
        Call allowPort("MISTERCHEFSQL1", "1433")
        Call allowPort("MISTERCHEFSQL2", "1434")
        Call setWindowsDate(gbxStatus)
        start()

    End Sub
    ''' <summary>
    ''' Runs the whole update once and then terminates the application with End, either on success
    ''' or on any failed comparison or correction step. Only an exception returns control to the
    ''' form, after its message is shown. The reference base is detached and reattached from the
    ''' fixed Original folder before use, so each run compares against those files rather than
    ''' whatever copy was attached before.
    ''' </summary>
    Private Sub start()
        Try
            ' BDDedicado marks the second pass over a dedicated server. It is passed to
            ' fieldsCorrige and DefaultCampos, and it also ends the loop after that pass.
            Dim BDDedicado As Boolean = False


            ' Opens the working connection for the main production database. The dedicated pass
            ' later calls inicioConexao again with True and the rebuilt connection string.
            inicioConexao(lcConexao, False)

            'ATUALIZANDO BASE DE DADOS DO MISTERCHEF-------------------------------------------------------------------------------------------------------------------

            'Backup do banco--------------------------------------------------------------------------------------------------------------------------------------------
            If ComCls.ReadConfig("Ajuste BD", "Backup", "0", ComCls.arqConfig) = "1" Then
                pbStatus.Position = 0
                frmEvent()
                gbxStatus.Text = "Fazendo backup da base..."
                frmEvent()
                ' Backup runs only when "Ajuste BD"/"Backup" is "1", and the setting defaults to
                ' "0". On failure the default button is No, which ends the process before anything
                ' is changed. Yes carries on without a backup.
                If Not (ComCls.BackupMisterChefRapido("AjusteBD")) Then
                    If (MsgBox("Erro ao efetuar backup da base, continuar assim mesmo ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "bd.net") = MsgBoxResult.No) Then
                        End
                    Else
                        pbStatus.Position = 100
                        frmEvent()
                    End If
                Else
                    pbStatus.Position = 100
                    frmEvent()
                End If
            End If

            pbStatus.Position = 0
            frmEvent()
            ' Detaching first removes any copy of the reference base still attached under that
            ' name, so sp_attach_db below can attach the Original folder files under the same
            ' database name.
            gbxStatus.Text = "Desconectando base original..."
            frmEvent()
            'tirando o link do banco--------------------------------------------------------------------------------------------------------------------------------------
            baseDetach("SELLERIONET ORIGINAL")
            pbStatus.Position = 100
            frmEvent()
            pbStatus.Position = 0
            frmEvent()
            gbxStatus.Text = "Anexando base original..."
            frmEvent()
            'anexando o original do CD--------------------------------------------------------------------------------------------------------------------------------------------
            baseAtach("EXEC sp_attach_db 'SELLERIONET ORIGINAL','C:\Ms\SelleRioNet\Dados\Original\SELLERIONET.MDF','C:\Ms\SelleRioNet\Dados\Original\SELLERIONET_log.LDF'")
            pbStatus.Position = 100
            frmEvent()

            pbStatus.Position = 0
            gbxStatus.Text = "Compactando banco original..."
            frmEvent()
            limpaCompactaOriginal()
            pbStatus.Position = 100
            frmEvent()
            pbStatus.Position = 0
            frmEvent()
            gbxStatus.Text = "Carregando tabelas..."
            frmEvent()
            ' The reference table list is loaded into gdcOriginal once, outside the loop, through
            ' ogConexao. Only the production list in gdcComum is reloaded on each pass, through
            ' tableLoads, because lcConexao changes between passes.
            loadGrid(gdcOriginal, ogConexao, "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE' ORDER BY TABLE_TYPE")
            pbStatus.Position = 100
            frmEvent()


            ' The body runs once for the main database and at most once more. The exit test below
            ' is true when dedicated mode is off, when both server names match ignoring case, or
            ' when BDDedicado is already set.
            Do
                'Pegando tabelas do banco-------------------------------------------------------------------------------------------------------------------------------------
                pbStatus.Position = 0
                frmEvent()
                tableLoads()
                pbStatus.Position = 100
                frmEvent()
                pbStatus.Position = 0
                gbxStatus.Text = "Compactando base ..."
                frmEvent()
                baseCompact(lcConexao, 1, 20)
                baseCompact(lcConexao, 2, 20)
                pbStatus.Position = 100
                frmEvent()
                'Comparando tabelas-------------------------------------------------------
                If Not (tablesCompare()) Then
                    ' Each failing check detaches the reference base before End, so its files are
                    ' not left attached to the server when the process stops.
                    baseDetach("SELLERIONET ORIGINAL")
                    End
                Else
                    pbStatus.Position = 0
                    frmEvent()
                End If
                'Comparando campos (tipos, tamanhos, etc...)
                If Not (fieldsCompare()) Then
                    baseDetach("SELLERIONET ORIGINAL")
                    End
                Else
                    pbStatus.Position = 0
                    ' Reference tables are reloaded only after fieldsCompare succeeds. They go
                    ' into the database named by bancoConfig, which the dedicated pass switches to
                    ' baseConfigS.
                    gbxStatus.Text = "Atualizando acessos ..."
                    frmEvent()
                    ' para os acessos dos usuarios
                    TablesOriginal(bancoConfig)
                    pbStatus.Position = 100
                    frmEvent()
                End If
                'Corrige Campos
                If Not (fieldsCorrige(BDDedicado)) Then
                    baseDetach("SELLERIONET ORIGINAL")
                    End
                Else
                    pbStatus.Position = 0
                    gbxStatus.Text = "Atribuindo valor aos campos ..."
                    frmEvent()
                    ' DefaultCampos receives the same BDDedicado flag as fieldsCorrige, plus the
                    ' current target database name, so both steps act on the same pass.
                    DefaultCampos(BDDedicado, bancoConfig)
                    pbStatus.Position = 100
                    frmEvent()

                End If

                'corrigindo storedprocedures
                If Not (ajustaStoreds()) Then
                    baseDetach("SELLERIONET ORIGINAL")
                    End
                Else
                    pbStatus.Position = 0
                    gbxStatus.Text = "Verificando configurações ..."
                    frmEvent()
                    'checa as configuracoes do sistema
                    ajusteConfigs(bancoConfig)
                    'verifica e adiciona a impressora nos cadastros
                    impressoraAllCadastro(ogConexao)
                    ' Printer entries are checked on both the reference connection and the current
                    ' production connection, which on the second pass is the dedicated server.
                    impressoraAllCadastro(lcConexao)
                    pbStatus.Position = 100
                    frmEvent()
                End If

                'dados de servidor dedicado
                If ComCls.ReadConfig("Rede", "Dedicado", "0", ComCls.arqConfig) = "0" Or LCase(sourceConfig) = LCase(sourceConfigS) Or BDDedicado = True Then
                    ' Detaching here, before Exit Do, releases the reference files from the server
                    ' so that the copy after the loop can read them.
                    baseDetach("SELLERIONET ORIGINAL")
                    Exit Do
                Else
                    'Set parameters for the next database
                    lcConexao = "data source=" & sourceConfigS & ";DataBase=" & baseConfigS & ";UID=" & userConfigS & "; pwd=" & passConfigS & ";Pooling=false"

                    ' The dedicated pass repeats the same steps on a connection string built from
                    ' sourceConfigS, baseConfigS, userConfigS and passConfigS, with connection
                    ' pooling turned off.
                    Text = "Ajuste de banco de dados Mister Chef.net (Dedicado)"
                    inicioConexao(lcConexao, True)
                    ' TablesOriginal reads the reference tables through the four-part name
                    ' [sourceConfig].[SELLERIONET ORIGINAL]. On the dedicated pass, the main
                    ' server must therefore be reachable by that name from the dedicated server.
                    linkedServer(sourceConfig, lcConexao)
                    ' bancoConfig names the target database used by TablesOriginal, DefaultCampos
                    ' and ajusteConfigs on the next pass.
                    bancoConfig = baseConfigS
                    ' Setting BDDedicado also changes the next pass: fieldsCorrige and
                    ' DefaultCampos receive True for the dedicated database.
                    BDDedicado = True
                End If


            Loop

            'final para cidades dedicadas
            If IO.File.Exists("C:\Ms\ProjetosNet\MisterChefNet\SQL Zerado\MISTERCHEFNET.MDF") Then
                ' When the template MDF exists, it is replaced by the reference data and log files
                ' used in this run. By this point the loop's exit has already detached them from
                ' the server.
                FileCopy("C:\Ms\SelleRioNet\Dados\Original\SELLERIONET.MDF", "C:\Ms\ProjetosNet\MisterChefNet\SQL Zerado\MISTERCHEFNET.MDF")
                FileCopy("C:\Ms\SelleRioNet\Dados\Original\SELLERIONET_log.LDF", "C:\Ms\ProjetosNet\MisterChefNet\SQL Zerado\MISTERCHEFNET_log.LDF")
            End If


            End
        Catch ex As Exception
            'mostra a mensagem de erro
            MsgBox(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Runs Comando on a new connection and binds the resulting DefaultView to Controle. Because
    ''' Controle is declared as Object, datasource is resolved at run time and any control exposing
    ''' that property works. Fill opens and closes the connection itself. The function returns True
    ''' only when the query and the binding succeed. Errors are shown in a message box and yield
    ''' False, which the callers treat as a failed step.
    ''' </summary>
    Private Function loadGrid(ByVal Controle As Object, ByVal Conexao As String, ByVal Comando As String) As Boolean
        loadGrid = False
        Try

            Dim conecta As SqlConnection = New SqlConnection(Conexao)

            Dim objDataSet As DataSet = New DataSet
            Dim objSqlDataAdapter As New SqlDataAdapter(Comando, conecta)
            ' "Teste" is only the key used to read the filled table back on the next line.
            objSqlDataAdapter.Fill(objDataSet, "Teste")

            Dim Dados As DataView = objDataSet.Tables("Teste").DefaultView
            Controle.datasource = Dados
            objSqlDataAdapter.Dispose()
            conecta.Dispose()
            conecta.Close()
            loadGrid = True
        Catch ex As Exception
            'mostra a mensagem de erro
            MsgBox(ex.Message)
        End Try
        Return loadGrid

    End Function
    ''' <summary>
    ''' Loads the INFORMATION_SCHEMA column list of one table from the reference base into
    ''' gdcOriginal_C and from the production base into gdcComum_C, both ordered by COLUMN_NAME.
    ''' Single quotes in the name are doubled for the SQL literal, so O'Brien becomes 'O''Brien'.
    ''' The function stops with False at the first load that fails.
    ''' </summary>
    Private Function fieldsTable(ByVal Tabela As String) As Boolean
        fieldsTable = False
        Try
            'carrega a aba dos fields do banco original-------------------------------------------------------------------------------------------------------------------
            If Not (loadGrid(gdcOriginal_C, ogConexao, "SELECT * FROM INFORMATION_SCHEMA.Columns WHERE TABLE_NAME = '" & Replace(Tabela, "'", "''") & "' ORDER BY COLUMN_NAME")) Then fieldsTable = False : Exit Function
            'cqrrega a aba dos fields do banco em producao----------------------------------------------------------------------------------------------------------------
            If Not (loadGrid(gdcComum_C, lcConexao, "SELECT * FROM INFORMATION_SCHEMA.Columns WHERE TABLE_NAME = '" & Replace(Tabela, "'", "''") & "' ORDER BY COLUMN_NAME")) Then fieldsTable = False : Exit Function

            fieldsTable = True
        Catch ex As Exception
            'mostra a mensagem de erro
            MsgBox(ex.Message)
        End Try
        Return fieldsTable
    End Function

    ''' <summary>
    ''' Fills the share percentage and the two account plans of purchase lines in [Pedidos Compras
    ''' Entregues], store by store, using the matching [Contas a Pagar] rows. Lines that still have
    ''' no plan afterwards receive 'NAO DEFINIDO'. Only lines where these fields are null or empty
    ''' are touched, so running it again leaves filled values alone.
    ''' </summary>
    Private Function ajustaPlanoContasCompras() As Boolean
        ajustaPlanoContasCompras = False
        Try

            Dim _dadosLoja As DataSet
            Dim lngLinha As Integer

            If Not (ComCls.RetornaConsulta(_dadosLoja, lcConexao, "SELECT DISTINCT([Loja]) as [Loja] FROM [Pedidos Compras Entregues]", False)) Then
                ajustaPlanoContasCompras = False
                Exit Function
            Else
                ' The zero-value update runs once for all stores, before the loop. Lines with a
                ' zero NF total therefore already have [%] = 0 and are not picked up by the
                ' null-[%] share calculation below.
                If _dadosLoja.Tables(0).Rows.Count <> 0 Then
                    ' atualiza o percentual zerado dos vasilhames ou outros produtos que não afetam o estoque
                    executeQuery("UPDATE [Pedidos compras Entregues] SET [Pedidos compras Entregues].[%] =  0 WHERE [Valor Total NF]=0 ", False)
                    For lngLinha = 0 To _dadosLoja.Tables(0).Rows.Count - 1
                        If Not (IsDBNull(_dadosLoja.Tables(0).Rows(lngLinha).Item("Loja"))) Then

                            ' Each line's [%] is its NF total as a share of the positive NF totals
                            ' of its order. For example, lines of 300 and 100 in one order sum to
                            ' 400 and get 75 and 25. Only lines with null [%] that join to a
                            ' Contas a Pagar row are updated. The store value is concatenated
                            ' unformatted, as a numeric literal.
                            executeQuery("UPDATE [Pedidos compras Entregues] SET [Pedidos compras Entregues].[%] =(P.[Valor Total NF] / (Select Sum(G.[Valor Total NF]) from [Pedidos Compras Entregues] G where G.[Nº Pedido]= P.[Nº Pedido] and G.[Valor Total NF]>0) * 100) " & _
                            "FROM  [Pedidos compras Entregues] P " & _
                            " INNER JOIN   [Contas a Pagar] C ON P.[Nº Pedido] = C.[Nº Pedido]" & _
                            " WHERE  P.[%] is null and P.Loja = " & _dadosLoja.Tables(0).Rows(lngLinha).Item("Loja"), False)

                            ' Primeiro Plano de Contas
                            executeQuery("UPDATE [Pedidos compras Entregues] SET [Pedidos compras Entregues].[Plano de Contas] = C.[Plano de Contas] " & _
                            " FROM  [Pedidos compras Entregues] P " & _
                            " INNER JOIN   [Contas a Pagar] C ON P.[Nº Pedido] = C.[Nº Pedido]" & _
                            " WHERE  (P.[Plano de Contas]  is null or P.[Plano de Contas]  = ''  ) and " & _
                            " P.Loja = " & _dadosLoja.Tables(0).Rows(lngLinha).Item("Loja"), False)

                            ' Segundo Plano de Contas
                            executeQuery("UPDATE [Pedidos compras Entregues] SET [Pedidos compras Entregues].[Plano de Contas2] = C.[Plano de Contas2] FROM " & _
                            " [Pedidos compras Entregues] P  INNER JOIN   [Contas a Pagar] C ON P.[Nº Pedido] = C.[Nº Pedido] " & _
                            "WHERE  (P.[Plano de Contas2] is null or P.[Plano de Contas2] = ''  ) and  P.Loja = " & _dadosLoja.Tables(0).Rows(lngLinha).Item("Loja"), False)

                            ' These fallbacks run after the copies from Contas a Pagar, so 'NAO
                            ' DEFINIDO' lands only on lines that still have no account plan.
                            executeQuery("UPDATE [Pedidos compras Entregues] SET [Pedidos compras Entregues].[Plano de Contas] = 'NAO DEFINIDO' FROM  [Pedidos compras Entregues] P WHERE  (P.[Plano de Contas]  is null or P.[Plano de Contas]  = ''  ) and  P.Loja = " & _dadosLoja.Tables(0).Rows(lngLinha).Item("Loja"), False)

                            executeQuery("UPDATE [Pedidos compras Entregues] SET [Pedidos compras Entregues].[Plano de Contas2] = 'NAO DEFINIDO' FROM  [Pedidos compras Entregues] P WHERE  (P.[Plano de Contas2] is null or P.[Plano de Contas2] = ''  ) and  P.Loja = " & _dadosLoja.Tables(0).Rows(lngLinha).Item("Loja"), False)

                        End If
                    Next
                End If
            End If

            ' The executeQuery results in the loop are not checked. Only a failed store query or
            ' an exception leaves the result False.
            ajustaPlanoContasCompras = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return ajustaPlanoContasCompras
    End Function

    ''' <summary>
    ''' Numbers products that have no [Ordem Touch], per store and subgroup, continuing after the
    ''' highest order already used there and following [Texto Botão Touch] order. naoExibeCardapio
    ''' selects whether products hidden from the menu or products shown on it are numbered. Products
    ''' marked as Mais Vendidos are left unnumbered.
    ''' </summary>
    Private Function ajustaOrdemTouch(ByVal naoExibeCardapio As Boolean) As Boolean
        ajustaOrdemTouch = False
        Dim _ordemLinha As Integer
        Dim _ordemMaxima As Integer
        Dim _dados As DataSet
        Dim _dadosQeryNaoOrdenados As DataSet
        Dim _dadosLoja As DataSet
        Dim strOrdem As String
        Dim _whereNaoExibe As String

        Try

            If naoExibeCardapio Then
                _whereNaoExibe = "[Não exibir no Cardápio] = 1"
            Else
                _whereNaoExibe = "[Não exibir no Cardápio] = 0"
            End If
            ' Work proceeds only when ComCls.ProcuraCampos1 returns True for the query of
            ' unnumbered products. Otherwise nothing is changed and the function returns True.
            If ComCls.ProcuraCampos1("Código Produto", lcConexao, "SELECT [Código Produto] FROM [Estoque] WHERE " & _whereNaoExibe & " AND [Ordem Touch] IS NULL", False) Then

                If Not (ComCls.RetornaConsulta(_dadosLoja, lcConexao, "SELECT DISTINCT([Loja]) As [Loja] FROM [Estoque]", False)) Then
                    ajustaOrdemTouch = False
                    Exit Function
                End If

                For _ordemLinha = 0 To _dadosLoja.Tables(0).Rows.Count - 1

                    If Not (IsDBNull(_dadosLoja.Tables(0).Rows(_ordemLinha).Item("Loja"))) Then
                        'procurar subgrupos q contem itens sem ordem-------------------------------------------------------------------------------------------------------
                        If Not (ComCls.RetornaConsulta(_dados, lcConexao, "SELECT DISTINCT([Subgrupo]) As [Subgrupo] FROM [Estoque] WHERE " & _whereNaoExibe & " AND [Loja] = " & ComCls.C_numCampo(_dadosLoja.Tables(0).Rows(_ordemLinha).Item("Loja"), False), False)) Then
                            ajustaOrdemTouch = False
                            Exit Function
                        End If
                        'grava a ordem dos itens pertencentes ao grupo de acordo com a descrição -------------------------------------------------------------------------
                        Dim p As Integer
                        For p = 0 To _dados.Tables(0).Rows.Count - 1
                            If Not (IsDBNull(_dados.Tables(0).Rows(p).Item("Subgrupo"))) Then

                                'achar o ponto de partida para a numeração dos itens sem numeração
                                If Not (ComCls.RetornaConsulta(_dadosQeryNaoOrdenados, lcConexao, "SELECT [Código Produto], [Ordem Touch], [Nome Produto] FROM [Estoque] WHERE " & _whereNaoExibe & " AND ([Mais Vendidos] = 0 OR [Mais Vendidos] IS NULL) AND [Ordem Touch] IS NULL AND [Subgrupo] = " & ComCls.C_strCampo(_dados.Tables(0).Rows(p).Item("Subgrupo"), False, 1, False) & " AND [Loja] = " & ComCls.C_numCampo(_dadosLoja.Tables(0).Rows(_ordemLinha).Item("Loja"), False) & " ORDER BY [Texto Botão Touch]", False)) Then
                                    ajustaOrdemTouch = False
                                    Exit Function
                                End If

                                'pega o maior da ordem touch por grupo e cadastro e acrescenta 1--------------------------------------------------------------------------------------------------------
                                If ComCls.CampoOptional(lcConexao, "SELECT MAX([Ordem Touch]) As [Ordem Touch] FROM [Estoque] WHERE [Ordem Touch] IS NOT NULL AND [Subgrupo] = " & ComCls.C_strCampo(_dados.Tables(0).Rows(p).Item("Subgrupo"), False, 1, False) & " AND [Loja] = " & ComCls.C_numCampo(_dadosLoja.Tables(0).Rows(_ordemLinha).Item("Loja"), False), False, True, "Ordem Touch") Then
                                    ' The maximum is taken over all products of the subgroup and
                                    ' store, regardless of the menu flag, so hidden and shown
                                    ' products of one subgroup draw from a single sequence.
                                    _ordemMaxima = CInt(ComCls.C_dblCampo(ComCls.Retorno1))
                                Else
                                    ajustaOrdemTouch = False
                                    Exit Function
                                End If

                                Dim lngLinha As Integer
                                For lngLinha = 0 To _dadosQeryNaoOrdenados.Tables(0).Rows.Count - 1
                                    If Not (IsDBNull(_dadosQeryNaoOrdenados.Tables(0).Rows(lngLinha).Item("Código Produto"))) Then

                                        ' With a maximum of 7 and three unnumbered products, they
                                        ' get 8, 9 and 10. A row with a null product code still
                                        ' advances lngLinha, which leaves a gap in the numbering.
                                        ' The integer sum is stored as text in strOrdem before
                                        ' being passed to C_numCampo.
                                        strOrdem = _ordemMaxima + lngLinha + 1

                                        executeQuery("UPDATE [Estoque] SET [Ordem Touch] = " & ComCls.C_numCampo(strOrdem, False) & " WHERE [Código Produto] = " & ComCls.C_numCampo(_dadosQeryNaoOrdenados.Tables(0).Rows(lngLinha).Item("Código Produto"), False) & " AND [Loja] = " & ComCls.C_numCampo(_dadosLoja.Tables(0).Rows(_ordemLinha).Item("Loja"), False), False)
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
            ajustaOrdemTouch = True
        Catch ex As Exception
            'mostra a mensagem de erro
            MsgBox(ex.Message)
        End Try
        Return ajustaOrdemTouch
    End Function

    ''' <summary>
    ''' Replaces the rows of five tables in database bd (Funcionarios Cadastro Telas, Tef Funções
    ''' ADM, TEFADM, IBGE Municipio and IBGE UF) with the rows of the same tables in SELLERIONET
    ''' ORIGINAL on server sourceConfig. Each table is emptied first and then filled with INSERT ...
    ''' SELECT over the column list that ComCls.PreparaCamposInsert builds from the production
    ''' table, so every listed column must also exist in the reference table. The first failing
    ''' statement returns False, leaving the earlier tables already replaced.
    ''' </summary>
    Private Function TablesOriginal(ByVal bd As String) As Boolean
        TablesOriginal = False
        Dim sql As String
        Dim campos As String
        Try
            campos = ""
            sql = ""

            ' The DELETE is unqualified and acts on whatever database executeQuery connects to,
            ' while the INSERT names bd explicitly. Both target the same table only when bd is
            ' that connection's database.
            If Not (executeQuery("DELETE FROM [Funcionarios Cadastro Telas]", False)) Then TablesOriginal = False : Exit Function
            campos = ComCls.PreparaCamposInsert(lcConexao, "Funcionarios Cadastro Telas")
            sql = "INSERT INTO [" & bd & "].dbo.[Funcionarios Cadastro Telas] (" & campos & _
                    ") SELECT " & campos & " FROM [" & sourceConfig & "].[SELLERIONET ORIGINAL].dbo.[Funcionarios Cadastro Telas]"
            If Not (executeQuery(sql, False)) Then TablesOriginal = False : Exit Function

            'funcoesADM
            If Not (executeQuery("DELETE FROM [Tef Funções ADM]", False)) Then TablesOriginal = False : Exit Function
            campos = ComCls.PreparaCamposInsert(lcConexao, "Tef Funções ADM")
            sql = "INSERT INTO [" & bd & "].dbo.[Tef Funções ADM] (" & campos & _
                    ") SELECT " & campos & " FROM [" & sourceConfig & "].[SELLERIONET ORIGINAL].dbo.[Tef Funções ADM]"
            If Not (executeQuery(sql, False)) Then TablesOriginal = False : Exit Function

            'tef ADM
            If Not (executeQuery("DELETE FROM [TEFADM]", False)) Then TablesOriginal = False : Exit Function
            campos = ComCls.PreparaCamposInsert(lcConexao, "TEFADM")
            sql = "INSERT INTO [" & bd & "].dbo.[TEFADM] (" & campos & _
                    ") SELECT " & campos & " FROM [" & sourceConfig & "].[SELLERIONET ORIGINAL].dbo.[TEFADM]"
            If Not (executeQuery(sql, False)) Then TablesOriginal = False : Exit Function

            'sep 2008  IBGE ibge
            If Not (executeQuery("DELETE FROM [IBGE Municipio]", False)) Then TablesOriginal = False : Exit Function
            campos = ComCls.PreparaCamposInsert(lcConexao, "IBGE Municipio")
            sql = "INSERT INTO [" & bd & "].dbo.[IBGE Municipio] (" & campos & _
                    ") SELECT " & campos & " FROM [" & sourceConfig & "].[SELLERIONET ORIGINAL].dbo.[IBGE Municipio]"
            If Not (executeQuery(sql, False)) Then TablesOriginal = False : Exit Function

            'sep 2008  IBGE ibge
            If Not (executeQuery("DELETE FROM [IBGE UF]", False)) Then TablesOriginal = False : Exit Function
            campos = ComCls.PreparaCamposInsert(lcConexao, "IBGE UF")
            sql = "INSERT INTO [" & bd & "].dbo.[IBGE UF] (" & campos & _
                    ") SELECT " & campos & " FROM [" & sourceConfig & "].[SELLERIONET ORIGINAL].dbo.[IBGE UF]"
            If Not (executeQuery(sql, False)) Then TablesOriginal = False : Exit Function


            TablesOriginal = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same delete-then-copy pattern for ImpressorasCodigos. Here the source has a
    ''' three-part name, so it is read from SELLERIONET ORIGINAL on the server of the executing
    ''' connection rather than through sourceConfig.
    ''' </summary>
    Private Function ajustaImpressora(ByVal bd As String) As Boolean
        ajustaImpressora = False
        Dim sql As String
        Dim campos As String
        Try
            sql = ""
            campos = ""


            If Not (executeQuery("DELETE FROM [ImpressorasCodigos]", False)) Then ajustaImpressora = False : Exit Function
            campos = ComCls.PreparaCamposInsert(lcConexao, "ImpressorasCodigos")
            sql = "INSERT INTO [" & bd & "].dbo.[ImpressorasCodigos] (" & campos & _
                    ") SELECT " & campos & " FROM [SELLERIONET ORIGINAL].dbo.[ImpressorasCodigos]"
            If Not (executeQuery(sql, False)) Then ajustaImpressora = False : Exit Function

            ajustaImpressora = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Reloads the production table list into gdcComum on each loop pass, so after the dedicated
    ''' pass switches lcConexao the grid holds the dedicated database's tables. Returns True only
    ''' when loadGrid succeeds.
    ''' </summary>
    Private Function tableLoads() As Boolean

        tableLoads = False
        Try
            'carrega a aba da tabela--------------------------------------------------------------------------------------------------------------------------------------
            If (loadGrid(gdcComum, lcConexao, "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE' ORDER BY TABLE_TYPE")) = True Then
                tableLoads = True
                Exit Function
            End If
            tableLoads = False
        Catch ex As Exception
            'mostra a mensagem de erro
            MsgBox(ex.Message)
        End Try
        Return tableLoads
    End Function

End Class
