' Fills in defaults and migrates data in the store database, then lines up its configuration
' tables with the local settings file. A long, fixed run of UPDATE statements replaces NULL
' columns with defaults, maps old supplier and printer values to current ones, and derives codes
' from other columns or lookup tables. After that, ComCls.CampoOptional reads single settings, and
' the code inspects ComCls.Retorno1 and Retorno2 straight after each call, so those shared values
' must not be overwritten in between. When sRemoto is True, the steps driven by the settings file
' are skipped. The method can ask the user a question, and it copies seed rows from a source
' server into empty tables.
Partial Public Class Frm_Ajusta_BD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when every step up to the end runs. A failed read of the product-lock
    ''' settings returns False early, and an exception returns False after showing its message. bd
    ''' names the target database for the seed-row copies; sRemoto set to True skips the
    ''' settings-file steps.
    ''' </summary>
    Private Function DefaultCampos(ByVal sRemoto As Boolean, ByVal bd As String) As Boolean

        ' The early-exit paths and the Catch block leave through Exit Function or Return False, so
        ' this starting value is what the caller sees whenever the final Return True is not
        ' reached.
        DefaultCampos = False

        ' Every statement below sits in one Try block, so the first exception stops all later
        ' steps. Anything already written stays written, because nothing here opens or rolls back
        ' a transaction.
        Try

            'Preenche o campo Loja com conteudo vazio na tabela Livros Fiscais
            executeQuery("UPDATE [Livros Fiscais] SET [Loja] = " & ComCls.C_numCampo(lojaConfig) & " WHERE [Loja] IS NULL")
            'Preenche o campo Gravar em Moviment com conteudo vazio
            executeQuery("UPDATE [Livros Fiscais] SET [Gravar em Moviment] = 1 WHERE [Gravar em Moviment] IS NULL")
            'Preenche o campo Nº Caixa com conteudo vazio
            executeQuery("UPDATE [Livros Fiscais] SET [Nº Caixa] = [Nº ECF Estabelecimento] WHERE [Nº Caixa] IS NULL")

            'Preenche o campo EmitirLeituraMensal com conteudo vazio
            executeQuery("UPDATE [Livros Fiscais] SET [EmitirLeituraMensal] = 0 WHERE [EmitirLeituraMensal] IS NULL")

            'Preenche o campo Exibir na Venda com conteudo vazio
            executeQuery("UPDATE [Grupo Subgrupo] SET [Exibir na Venda] = 0 WHERE [Exibir na Venda] IS NULL")

            'Preenche o campo pedido completo com conteudo vazio
            executeQuery("UPDATE [Grupo Subgrupo] SET [Pedido Completo] = 0 WHERE [Pedido Completo] IS NULL")

            'Preenche o campo ordem com conteudo vazio
            executeQuery("UPDATE [Grupo Subgrupo] SET [Ordem] = 0 WHERE [Ordem] IS NULL")

            'Preenche o campo Percentual Esperado com conteudo vazio
            executeQuery("UPDATE [Plano de Contas] SET [Percentual Esperado] = 0 WHERE [Percentual Esperado] IS NULL")

            'Preenche o campo "Exige Observação" com conteudo vazio
            executeQuery("UPDATE [Estoque] SET [Exige Observação] = 0 WHERE [Exige Observação] IS NULL")

            'Preenche o campo Integracao Chopp Control com conteudo vazio
            executeQuery("UPDATE [Estoque] SET [Integracao Chopp Control] = 0 WHERE [Integracao Chopp Control] IS NULL")

            'Preenche o campo Integracao Digitot com conteudo vazio
            executeQuery("UPDATE [Estoque] SET [Integracao Digitot] = 0 WHERE [Integracao Digitot] IS NULL")

            'Preenche o campo Inventario no Fechamento com conteudo vazio
            executeQuery("UPDATE [Estoque] SET [Inventario no Fechamento] = 0 WHERE [Inventario no Fechamento] IS NULL")

            'Preenche o campo Atualizado com conteudo vazio
            executeQuery("UPDATE [Clientes] SET [Atualizado] = 0 WHERE [Atualizado] IS NULL")

            'Preenche o campo [Atualização Não Exibir no Cardápio] com conteudo vazio
            executeQuery("UPDATE [Estoque] SET [Atualização Não Exibir no Cardápio] = 0 WHERE [Atualização Não Exibir no Cardápio] IS NULL")

            'Unifica todos os clientes em uma loja.
            'Preenche o campo Loja com o numero da loja
            executeQuery("UPDATE [Clientes] SET [Loja] = " & ComCls.C_numCampo(lojaConfig) & " WHERE Loja = 0 OR [Loja] = '' OR [Loja] IS NULL")

            'Preenche o campo Pre Pago em Contas Assinadas
            executeQuery("UPDATE [Conta Corrente Assinada] SET [Pre Pago] = 0 WHERE [Pre Pago] IS NULL")

            'Preenche o campo Mapa em CEP
            executeQuery("UPDATE [CEP] SET [Mapa] = 0 WHERE [Mapa] IS NULL")

            'Preenche o campo Data Venda
            executeQuery("UPDATE [Produto] SET [Data Venda] = CONVERT(CHAR(10), [Data/Hora Venda], 120)")
            ' Neither statement has a WHERE clause, so every row in Produto and Produto Local is
            ' rewritten on each run. CONVERT style 120 gives text in the form yyyy-mm-dd hh:mi:ss,
            ' and CHAR(10) keeps only the first ten characters, the yyyy-mm-dd date part.
            executeQuery("UPDATE [Produto Local] SET [Data Venda] = CONVERT(CHAR(10), [Data/Hora Venda], 120)")

            'Preenche o campo "Produto Happy Hour" com o valor 0
            executeQuery("UPDATE [Estoque] SET [Produto Happy Hour] = 0 WHERE [Produto Happy Hour] IS NULL")

            'Preenche o campo "Abate Produto Happy Hour" com o valor 0
            executeQuery("UPDATE [Estoque] SET [Abate Produto Happy Hour] = 0 WHERE [Abate Produto Happy Hour] IS NULL")

            'Preenche o campo "Nº Fechamento 2" com o valor de "Nº Fechamento".
            executeQuery("UPDATE [Fechamentos Recebidos] SET [Nº Fechamento 2] = [Nº Fechamento] WHERE [Nº Fechamento 2] IS NULL")

            'Preenche o campo "Menor de Idade" com 0
            executeQuery("UPDATE [Estoque] SET [Menor de Idade] = 0 WHERE [Menor de Idade] IS NULL")

            'Preenche o campo "Perfil" com 0
            executeQuery("UPDATE [Funcionários] SET [Perfil] = 0 WHERE [Perfil] IS NULL")

            'Preenche o campo "Membro de Perfil" com 0
            executeQuery("UPDATE [Funcionários] SET [Membro de Perfil] = 0 WHERE [Membro de Perfil] IS NULL")

            'Preenche o campo "Preço Original" com o valor do preço.
            executeQuery("UPDATE [Movimentação] SET [Preço Original] = [Preço] WHERE [Preço Original] IS NULL")

            'Preenche o campo "Quantidade Original" com o valor da quantidade.
            executeQuery("UPDATE [Movimentação] SET [Quantidade Original] = [Quantidade] WHERE [Quantidade Original] IS NULL")

            'Troca o fornecedor antigo por "FRANQUIA" em "Produto"
            executeQuery("UPDATE [Produto] SET [Fornecedor] = 'FRANQUIA' WHERE [Fornecedor] = 'REDE ALFA'")

            'Troca o fornecedor antigo por "FRANQUIA" em "Estoque"
            executeQuery("UPDATE [Estoque] SET [Fornecedor] = 'FRANQUIA' WHERE [Fornecedor] = 'REDE ALFA'")

            'Troca o campo "Nome Fornecedor" antigo por "FRANQUIA" em "Fornecedores"
            executeQuery("UPDATE [Fornecedores] SET [Nome Fornecedor]= 'FRANQUIA' WHERE [Nome Fornecedor]= 'REDE ALFA'")

            'Troca o fornecedor antigo por "FRANQUIA 2" em "Produto"
            executeQuery("UPDATE [Produto] SET [Fornecedor] = 'FRANQUIA 2' WHERE [Fornecedor] = 'REDE BETA'")

            'Troca o fornecedor antigo por "FRANQUIA 2" em "Estoque"
            executeQuery("UPDATE [Estoque] SET [Fornecedor] = 'FRANQUIA 2' WHERE [Fornecedor] = 'REDE BETA'")

            'Troca o campo "Nome Fornecedor" antigo por "FRANQUIA 2" em "Fornecedores"
            executeQuery("UPDATE [Fornecedores] SET [Nome Fornecedor]= 'FRANQUIA 2' WHERE [Nome Fornecedor] = 'REDE BETA'")

            'Preenche o campo Repique de Funcionários
            executeQuery("UPDATE [Funcionários] SET [Repique] = [Comissão] WHERE [Repique] IS NULL")

            'Preenche o campo "Imprimir Monitor"
            executeQuery("UPDATE [Estoque] SET [Imprimir Monitor] = 1 WHERE [Imprimir Monitor] IS NULL")

            'Atualiza o modelo do ecf zpm para logger
            executeQuery("UPDATE [Configurações Periféricos] SET [Modelo ECF] = 'ELGIN LOGGER' WHERE [Modelo ECF] = 'ZPM'")

            'Preenche o campo Motivo Almoxarifado
            executeQuery("UPDATE [Configurações Controles] SET [Bloqueia Motivo Almoxarifado] = 0 where [Bloqueia Motivo Almoxarifado] IS NULL")

            ' This runs after the supplier renames above, which changed both Estoque.Fornecedor
            ' and Fornecedores.Nome Fornecedor, so renamed items still join to the renamed
            ' supplier row. There is no NULL filter, so each matching Estoque row gets its code
            ' recomputed. Rows whose supplier name has no match keep their current code.
            executeQuery("UPDATE [Estoque] SET  [Estoque].[Código Fornecedor] = [Fornecedores].[Código Fornecedor]" & _
            "FROM  [Estoque]" & _
            "   INNER JOIN [Fornecedores]" & _
            " On [Estoque].[Fornecedor] = [Fornecedores].[Nome Fornecedor]")

            ' Each statement filtered by IS NULL changes only rows that have no value yet, so a
            ' second run leaves anything already set, including user choices, untouched.
            executeQuery("UPDATE [Estoque] SET [Nao Vendavel] = 0 WHERE [Nao Vendavel] IS NULL")
            executeQuery("UPDATE [Estoque] SET [Promo Habilitado] = 0 WHERE [Promo Habilitado] IS NULL")
            executeQuery("UPDATE [Estoque] SET [Promo Domingo] = 0 WHERE [Promo Domingo] IS NULL")
            executeQuery("UPDATE [Estoque] SET [Promo Segunda] = 0 WHERE [Promo Segunda] IS NULL")
            executeQuery("UPDATE [Estoque] SET [Promo Terça] = 0 WHERE [Promo Terça] IS NULL")
            executeQuery("UPDATE [Estoque] SET [Promo Quarta] = 0 WHERE [Promo Quarta] IS NULL")
            executeQuery("UPDATE [Estoque] SET [Promo Quinta] = 0 WHERE [Promo Quinta] IS NULL")
            executeQuery("UPDATE [Estoque] SET [Promo Sexta] = 0 WHERE [Promo Sexta] IS NULL")
            executeQuery("UPDATE [Estoque] SET [Promo Sabado] = 0 WHERE [Promo Sabado] IS NULL")
            ' The weekday promo flags and the percentage all start at 0, so a product with no
            ' promo data reads as having no promotion on any day.
            executeQuery("UPDATE [Estoque] SET [Promo Percentual] = 0 WHERE [Promo Percentual] IS NULL")

            executeQuery("UPDATE [Estoque] SET [Vender Apenas em Promo] = 0 WHERE [Vender Apenas em Promo] IS NULL")

            executeQuery("UPDATE [Estoque] SET [Exibe Adicional] = 0 WHERE [Exibe Adicional] IS NULL")

            executeQuery("UPDATE [Estoque] SET [Exibe Adicional em Cascata] = 0 WHERE [Exibe Adicional em Cascata] IS NULL")
            executeQuery("UPDATE [Estoque] SET [Um Adicional] = 0 WHERE [Um Adicional] IS NULL")

            ' These text columns get an empty string rather than 0, so later string handling sees
            ' '' instead of NULL.
            executeQuery("UPDATE [Estoque] SET [Plano de Contas] = '' WHERE [Plano de Contas] IS NULL")
            executeQuery("UPDATE [Estoque] SET [Plano de Contas2] = '' WHERE [Plano de Contas2] IS NULL")

            executeQuery("UPDATE [Descontos Tipos] SET [Todos Subgrupos] = 0 WHERE [Todos Subgrupos] IS NULL")
            ' Discount types with no value count as not covering all subgroups and as having a
            ' validator code of 0.
            executeQuery("UPDATE [Descontos Tipos] SET [Código Validador] = 0 WHERE [Código Validador] IS NULL")

            executeQuery("UPDATE [Estoque] SET [Nao Vender Adicional] = 0 WHERE [Nao Vender Adicional] IS NULL")

            executeQuery("UPDATE [Configurações Controles] SET [Bloqueia Especial] = 0 where [Bloqueia Especial] IS NULL")

            ' A correlated subquery copies Dividido por from the Estoque row with the same product
            ' code and store. If no such row exists, the subquery yields NULL and the column stays
            ' NULL. If more than one row matches, SQL Server raises an error, which ends the
            ' method through the Catch block.
            executeQuery("UPDATE [Pedidos Compras Entregues] SET [Dividido por] = " + _
                        "(SELECT [Dividido por] FROM [Estoque] " + _
                        "WHERE [Código Produto] = [Pedidos Compras Entregues].[Código Produto] AND " + _
                        "[Loja] = [Pedidos Compras Entregues].[Loja]) " + _
                        "WHERE [Dividido por] IS NULL")

            executeQuery("UPDATE [Produto] SET [1/3] = 0 WHERE [1/3] IS NULL")

            ' IAT defaults to 'T' for every product that has no value.
            executeQuery("UPDATE [Estoque] SET [IAT] = 'T' WHERE [IAT] IS NULL")
            ' The IPPT default depends on Produto Composto: 0 gives 'T' and 1 gives 'P'. Rows
            ' where Produto Composto is NULL or any other value keep a NULL IPPT.
            executeQuery("UPDATE [Estoque] SET [IPPT] = 'T' WHERE [IPPT] IS NULL AND [Produto Composto] = 0")
            executeQuery("UPDATE [Estoque] SET [IPPT] = 'P' WHERE [IPPT] IS NULL AND [Produto Composto] = 1")

            executeQuery("UPDATE [Estoque] SET [Mais Vendidos] = 0 WHERE [Mais Vendidos] IS NULL")
            executeQuery("UPDATE [Estoque] SET [Mais Vendidos] = 0 WHERE [Mais Vendidos] IS NULL")

            ' Unlike most flags here, Exibir Venda defaults to 1, so existing compositions stay
            ' visible at sale.
            executeQuery("UPDATE [Composições] SET [Exibir Venda] = 1 WHERE [Exibir Venda] IS NULL")

            executeQuery("UPDATE [Estoque] SET [Quantidade Maxima Adicionais] = 0 WHERE [Quantidade Maxima Adicionais] IS NULL")

            executeQuery("update [lojas] set [propria] = 0 where [propria] is null")

            ' The state code must be filled before the city step on the next statement, because
            ' that step needs [IBGE UF] to be non-NULL and matches on it.
            executeQuery("UPDATE [CEP] SET [IBGE UF] = [IBGE UF].[Codigo IBGE] FROM [CEP], [IBGE UF] WHERE [CEP].[UF] = [IBGE UF].[Sigla UF] AND [CEP].[IBGE UF] IS NULL")

            ' A municipality counts only when the first two characters of its code equal the row's
            ' state code. For example, a code of 1234567 cast to nvarchar gives '12', so it
            ' matches only CEP rows whose [IBGE UF] is 12. This keeps same-named cities in
            ' different states apart.
            executeQuery("UPDATE [CEP] SET [IBGE Cidade] = [IBGE Municipio].[Codigo IBGE] FROM [CEP], [IBGE Municipio] WHERE [CEP].Cidade = [IBGE Municipio].[Municipio] AND [CEP].[IBGE UF] IS NOT NULL AND [CEP].[IBGE UF] = left(cast([IBGE Municipio].[Codigo IBGE] as nvarchar),2) AND [CEP].[IBGE Cidade] IS NULL")

            ' Client rows with an empty or NULL Estado are left out, so they keep a NULL state
            ' code. As a result, the municipality step that follows also skips them.
            executeQuery("UPDATE [Clientes] SET [Clientes].[IBGE UF] = [IBGE UF].[Codigo IBGE] FROM [Clientes], [IBGE UF] WHERE [Clientes].[Estado] = [IBGE UF].[Sigla UF] AND [Clientes].[IBGE UF] is null AND [Clientes].[Estado] IS NOT NULL AND [Clientes].[Estado] <> ''")

            executeQuery("UPDATE [Clientes] SET [Clientes].[IBGE Municipio] = [IBGE Municipio].[Codigo IBGE] FROM [Clientes][Clientes], [IBGE Municipio] WHERE [Clientes].[Cidade] = [IBGE Municipio].[Municipio] AND [Clientes].[IBGE UF] = left(cast([IBGE Municipio].[Codigo IBGE] as nvarchar),2) AND [Clientes].[IBGE Municipio] IS NULL AND [Clientes].[IBGE UF] IS NOT NULL AND [Clientes].[Estado] IS NOT NULL AND [Clientes].[Estado] <> '' AND [Clientes].[Cidade] IS NOT NULL AND [Clientes].[Cidade] <> ''")

            ' This is the same two-step pattern as for Clientes: the state first, then the
            ' municipality, which is checked against the first two characters of its code.
            executeQuery("UPDATE [Clientes Local] SET [Clientes Local].[IBGE UF] = [IBGE UF].[Codigo IBGE] FROM [Clientes Local], [IBGE UF] WHERE [Clientes Local].[Estado] = [IBGE UF].[Sigla UF] AND [Clientes Local].[IBGE UF] IS NULL AND [Clientes Local].[Estado] IS NOT NULL AND [Clientes Local].[Estado] <> ''")

            executeQuery("UPDATE [Clientes Local] SET [Clientes Local].[IBGE Municipio] = [IBGE Municipio].[Codigo IBGE] FROM [Clientes Local], [IBGE Municipio] WHERE [Clientes Local].[Cidade] = [IBGE Municipio].[Municipio] AND [Clientes Local].[IBGE UF] = left(cast([IBGE Municipio].[Codigo IBGE] as nvarchar),2) AND [Clientes Local].[IBGE Municipio] IS NULL AND [Clientes Local].[IBGE UF] IS NOT NULL AND [Clientes Local].[Estado] IS NOT NULL AND [Clientes Local].[Estado] <> '' AND [Clientes Local].[Cidade] IS NOT NULL AND [Clientes Local].[Cidade] <> ''")

            ' Fornecedores, Funcionários and Lojas keep their state code in [IBGE Estado] rather
            ' than [IBGE UF]. Each table gets its state filled before its city, for the same
            ' prefix match.
            executeQuery("UPDATE [Fornecedores] SET [Fornecedores].[IBGE Estado] = [IBGE UF].[Codigo IBGE] FROM [Fornecedores], [IBGE UF] WHERE [Fornecedores].[Estado] = [IBGE UF].[Sigla UF] AND [Fornecedores].[IBGE Estado] IS NULL AND [Fornecedores].[Estado] IS NOT NULL AND [Fornecedores].[Estado] <> ''")

            executeQuery("UPDATE [Fornecedores] SET [Fornecedores].[IBGE Cidade] = [IBGE Municipio].[Codigo IBGE] FROM [Fornecedores], [IBGE Municipio] WHERE [Fornecedores].[Cidade] = [IBGE Municipio].[Municipio] AND [Fornecedores].[IBGE Estado] = left(cast([IBGE Municipio].[Codigo IBGE] as nvarchar),2) AND [Fornecedores].[IBGE Cidade] IS NULL AND [Fornecedores].[IBGE Estado] IS NOT NULL AND [Fornecedores].[Estado] IS NOT NULL AND [Fornecedores].[Estado] <> '' AND [Fornecedores].[Cidade] IS NOT NULL AND [Fornecedores].[Cidade] <> ''")

            executeQuery("UPDATE [Funcionários] SET [Funcionários].[IBGE Estado] = [IBGE UF].[Codigo IBGE] FROM [Funcionários], [IBGE UF] WHERE [Funcionários].[Estado] = [IBGE UF].[Sigla UF] AND [Funcionários].[IBGE Estado] IS NULL AND [Funcionários].[Estado] IS NOT NULL AND [Funcionários].[Estado] <> ''")

            executeQuery("UPDATE [Funcionários] SET [Funcionários].[IBGE Cidade] = [IBGE Municipio].[Codigo IBGE] FROM [Funcionários], [IBGE Municipio] WHERE [Funcionários].[Cidade] = [IBGE Municipio].[Municipio] AND [Funcionários].[IBGE Estado] = left(cast([IBGE Municipio].[Codigo IBGE] as nvarchar),2) AND [Funcionários].[IBGE Cidade] IS NULL AND [Funcionários].[IBGE Estado] IS NOT NULL AND [Funcionários].[Estado] IS NOT NULL AND [Funcionários].[Estado] <> '' AND [Funcionários].[Cidade] IS NOT NULL AND [Funcionários].[Cidade] <> ''")

            executeQuery("UPDATE [Lojas] SET [Lojas].[IBGE Estado] = [IBGE UF].[Codigo IBGE] FROM [Lojas], [IBGE UF] WHERE [Lojas].[Estado] = [IBGE UF].[Sigla UF] AND [Lojas].[IBGE Estado] IS NULL AND [Lojas].[Estado] IS NOT NULL AND [Lojas].[Estado] <> ''")

            executeQuery("UPDATE [Lojas] SET [Lojas].[IBGE Cidade] = [IBGE Municipio].[Codigo IBGE] FROM [Lojas], [IBGE Municipio] WHERE [Lojas].[Cidade] = [IBGE Municipio].[Municipio] AND [Lojas].[IBGE Estado] = left(cast([IBGE Municipio].[Codigo IBGE] as nvarchar),2) AND [Lojas].[IBGE Cidade] IS NULL AND [Lojas].[IBGE Estado] IS NOT NULL AND [Lojas].[Estado] IS NOT NULL AND [Lojas].[Estado] <> '' AND [Lojas].[Cidade] IS NOT NULL AND [Lojas].[Cidade] <> ''")

            executeQuery("UPDATE [Estoque] SET [contabilizar_ticket_medio] = 0 WHERE [contabilizar_ticket_medio] IS NULL")

            ' ajustaOrdemTouch is called once with each flag value, False first and then True.
            ajustaOrdemTouch(False)
            ajustaOrdemTouch(True)

            ajustaPlanoContasCompras()

            ' This receives the same connection, lcConexao, that the settings reads below use.
            ajustaCampoSerieECF(lcConexao)

            ' The variable is a String but is given the numbers 0 and 1, so it is concatenated
            ' into the SQL as the text "0" or "1".
            Dim _cartaoPrePago As String
            ' The flag becomes 1 only when the read succeeds and Retorno1 is exactly "True". For
            ' example, "False", an empty value or a failed read all give 0.
            If ComCls.CampoOptional(lcConexao, "SELECT [Cartão Pré Pago] FROM [Configurações Cartão]", False, True, "Cartão Pré Pago") = False Then
                _cartaoPrePago = 0
            Else
                If ComCls.Retorno1 = "True" Then
                    _cartaoPrePago = 1
                Else
                    _cartaoPrePago = 0
                End If
            End If
            'Preenche campo Pré Pago em cartões gerados
            executeQuery("UPDATE [Cartoes Gerados] SET [Pre Pago] = " & _cartaoPrePago & " WHERE [Pre Pago] IS NULL")

            ' Only a non-remote run fills Zerar Numero Cupom from the settings file. The column is
            ' written when the read fails or returns blank, and an existing value is left alone.
            If sRemoto = False Then
                'Preenche campo para zerar numero do cupom
                If ComCls.CampoOptional(lcConexao, "SELECT [Zerar Numero Cupom] FROM [Configurações Fechamento Caixa]", False, True, "Zerar Numero Cupom") = False Then
                    ' Val reads the leading number of the setting and gives 0 for text that does
                    ' not start with one, and CInt then rounds. For example, "1" gives 1, "abc"
                    ' gives 0 and "2.7" gives 3. The UPDATE has no WHERE, so every row in the
                    ' table is set.
                    executeQuery("UPDATE [Configurações Fechamento Caixa] SET [Zerar Numero Cupom] = " & CInt(Val(ComCls.ReadConfig("Caixa", "Zerar Cupom", "0", ComCls.arqConfig))))
                Else
                    If Trim(ComCls.Retorno1) = "" Then
                        executeQuery("UPDATE [Configurações Fechamento Caixa] SET [Zerar Numero Cupom] = " & CInt(Val(ComCls.ReadConfig("Caixa", "Zerar Cupom", "0", ComCls.arqConfig))))
                    End If
                End If

            End If

            'Preenche campo bloqueio preço em produtos
            If ComCls.CampoOptional(lcConexao, "SELECT COUNT([Código Produto]) As [Numero] FROM [Estoque] WHERE [Bloquear Preço] IS NULL", False, True, "Numero") = False OrElse _
            ComCls.Retorno1 <> "0" Then
                ' The prompt appears only while some products still have a NULL Bloquear Preço, or
                ' when the count cannot be read. Once the nulls are filled, later runs skip it.
                ' MsgBox blocks until the user answers.
                If MsgBox("Se você exporta cadastro de produtos e define o preço de venda, escolha [Sim], caso contrário, escolha [Nao] !", MsgBoxStyle.YesNo + MsgBoxStyle.Question, ComCls.paf_nome) = MsgBoxResult.Yes Then
                    ' Yes sets the lock to 1 on the NULL rows only. No sets them to 0.
                    executeQuery("UPDATE [Estoque] SET [Bloquear Preço] = 1 WHERE [Bloquear Preço] IS NULL")
                Else
                    executeQuery("UPDATE [Estoque] SET [Bloquear Preço] = 0 WHERE [Bloquear Preço] IS NULL")
                End If
            End If

            ' The TEF settings are pushed from the settings file into the table only on a
            ' non-remote run.
            If sRemoto = False Then
                ' When the setting is absent, the dial-up TEF path falls back to the literal
                ' default given here.
                Dim _sTefPadrao As String = ComCls.ReadConfig("TEF Padrao", "Caminho", "C:\TEF_DIAL\", ComCls.arqConfig)
                ' The column is rewritten only when the read fails or the stored path differs
                ' other than in letter case. For example, a stored "c:\tef_dial\" against the
                ' default "C:\TEF_DIAL\" counts as equal and is left alone.
                If ComCls.CampoOptional(lcConexao, "SELECT [Caminho TEF Discado] FROM [Configurações Periféricos]", False, True, "Caminho TEF Discado") = False OrElse _
                    UCase(ComCls.Retorno1) <> UCase(_sTefPadrao) Then
                    ' C_strCampo turns the path into the SQL value, and the UPDATE has no WHERE,
                    ' so every row of Configurações Periféricos gets it.
                    executeQuery("UPDATE [Configurações Periféricos] SET [Caminho TEF Discado] = " & ComCls.C_strCampo(_sTefPadrao, , 1))
                End If

                ' Without its own setting the dedicated path takes the dial-up path's value.
                Dim _sTefDedicado As String = ComCls.ReadConfig("TEF Dedicado", "Caminho", _sTefPadrao, ComCls.arqConfig)
                If ComCls.CampoOptional(lcConexao, "SELECT [Caminho TEF Dedicado] FROM [Configurações Periféricos]", False, True, "Caminho TEF Dedicado") = False OrElse _
                    UCase(ComCls.Retorno1) <> UCase(_sTefDedicado) Then
                    executeQuery("UPDATE [Configurações Periféricos] SET [Caminho TEF Dedicado] = " & ComCls.C_strCampo(_sTefDedicado, , 1))
                End If

                Dim _sTefVias As String = ComCls.ReadConfig("TEF Padrao", "Vias", "2", ComCls.arqConfig)
                ' The copy count is compared after C_dblCampo converts both sides, not as raw
                ' text, and it is written only when the two differ or the read fails.
                If ComCls.CampoOptional(lcConexao, "SELECT [Número Vias TEF] FROM [Configurações Periféricos]", False, True, "Número Vias TEF") = False OrElse _
                    ComCls.C_dblCampo(ComCls.Retorno1) <> ComCls.C_dblCampo(_sTefVias) Then
                    executeQuery("UPDATE [Configurações Periféricos] SET [Número Vias TEF] = " & ComCls.C_numCampo(_sTefVias))
                End If

                ' The Hipercard path follows the same case-insensitive compare-then-write rule,
                ' with its own default.
                Dim _sHiperPadrao As String = ComCls.ReadConfig("TEF Hipercard", "Caminho", "C:\HiperTEF\", ComCls.arqConfig)
                If ComCls.CampoOptional(lcConexao, "SELECT [Caminho TEF Hipercard] FROM [Configurações Periféricos]", False, True, "Caminho TEF Hipercard") = False OrElse _
                    UCase(ComCls.Retorno1) <> UCase(_sHiperPadrao) Then
                    executeQuery("UPDATE [Configurações Periféricos] SET [Caminho TEF Hipercard] = " & ComCls.C_strCampo(_sHiperPadrao, , 1))
                End If
            End If

            ' The seed copy runs only when CampoOptional returns False for this table, and a table
            ' that already holds rows is handled by the True branch.
            If ComCls.CampoOptional(lcConexao, "SELECT * FROM [Tabelas Copiar Local]", False, False, "Tabela") = False Then
                ' One column list serves both the INSERT and the SELECT, so the columns line up by
                ' position.
                Dim campos As String = ComCls.PreparaCamposInsert(lcConexao, "Tabelas Copiar Local")

                ' Doubling each ] escapes bd and sourceConfig inside the bracketed names. The
                ' four-part source name reads server, database, schema and table, so sourceConfig
                ' names the server that holds the fixed source database.
                executeQuery("INSERT INTO [" + Replace(bd, "]", "]]") + "].dbo.[Tabelas Copiar Local] (" + campos + ")" + _
                        " SELECT " + campos + _
                        " FROM [" & Replace(sourceConfig, "]", "]]") & "].[SELLERIONET ORIGINAL].dbo.[Tabelas Copiar Local]")
            End If

            If sRemoto = False Then
                ' Both lock flags are read in one call, which fills Retorno1 and Retorno2 for the
                ' checks below.
                If ComCls.CampoOptional(lcConexao, "SELECT [Bloqueia Produto], [Bloqueia Composição] FROM [Configurações Controles]", False, True, "Bloqueia Produto", "Bloqueia Composição") = False Then
                    ' This exit skips the Motivo Almoxarifado seed copy and returns False, even
                    ' though every earlier update has already been applied.
                    Return False
                End If

                If Trim(ComCls.Retorno1) = "" Then
                    ' The mapping is inverted: a setting of "0" stores 1 (locked), and any other
                    ' value, including the default "1", stores 0.
                    If ComCls.ReadConfig("Cadastros", "Produtos", "1", ComCls.arqConfig) = "0" Then
                        executeQuery("UPDATE [Configurações Controles] SET [Bloqueia Produto] = 1 ")
                    Else
                        executeQuery("UPDATE [Configurações Controles] SET [Bloqueia Produto] = 0 ")
                    End If
                End If

                ' Retorno2 carries the second column, Bloqueia Composição, from the same read. It
                ' follows the same inverted mapping, using the Composicao key.
                If Trim(ComCls.Retorno2) = "" Then
                    If ComCls.ReadConfig("Cadastros", "Composicao", "1", ComCls.arqConfig) = "0" Then
                        executeQuery("UPDATE [Configurações Controles] SET [Bloqueia Composição] = 1 ")
                    Else
                        executeQuery("UPDATE [Configurações Controles] SET [Bloqueia Composição] = 0 ")
                    End If
                End If
            End If


            ' This uses the same empty-table test and copy pattern as Tabelas Copiar Local, here
            ' for the Motivo Almoxarifado rows.
            If ComCls.CampoOptional(lcConexao, "SELECT * FROM [Motivo Almoxarifado]", False, False, "Motivo") = False Then

                Dim campos As String = ComCls.PreparaCamposInsert(lcConexao, "Motivo Almoxarifado")

                executeQuery("INSERT INTO [" + Replace(bd, "]", "]]") + "].dbo.[Motivo Almoxarifado] (" + campos + ")" + _
                        " SELECT " + campos + _
                        " FROM [" & Replace(sourceConfig, "]", "]]") & "].[SELLERIONET ORIGINAL].dbo.[Motivo Almoxarifado]")


            End If

            ' Reached only when no early exit and no exception happened, and it is the only path
            ' that returns True.
            Return True

        Catch ex As Exception
            ' The exception's message is shown to the user, and Exit Function then returns the
            ' False set at the start.
            MsgBox(ex.Message)
            Exit Function
        End Try

    End Function

End Class
