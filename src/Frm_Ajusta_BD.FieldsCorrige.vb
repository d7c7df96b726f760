' Brings a SQL Server database's tables and data into the layout the program expects, through one
' routine that sends a fixed sequence of DDL and UPDATE batches through executeQuery. Many changes
' run every time. Others are gated by a lookup in INFORMATION_SCHEMA.Columns through
' ComCls.CampoOptional, and each gate reads the answer from the shared field ComCls.Retorno1 right
' after its own lookup. A column type change uses a rebuild pattern: create a Tmp_ table, copy the
' rows, drop the original and rename the copy. The sRemoto flag skips the file, folder and
' cross-database steps, and the routine reports success only if it reaches its last statement.
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports Util
Imports ClassesSelleRioNet

Partial Public Class Frm_Ajusta_BD
    Inherits System.Windows.Forms.Form

#Region "Fields Corrige"

    ''' <summary>
    ''' Returns True only when every step below has been issued. A True sRemoto skips the Caixa zip,
    ''' the Clientes folder setup and the Entrega Ultimo Pedido move, and leaves only database work.
    ''' Each step is its own executeQuery call, so an early exit or an exception leaves the batches
    ''' already sent in place; this function does not undo them.
    ''' </summary>
    Private Function fieldsCorrige(ByVal sRemoto As Boolean) As Boolean

        ' Set first so that every Exit Function below, and the Catch path, report failure without
        ' another assignment.
        fieldsCorrige = False

        Try
            ' Reused for each batch. Each block starts with a plain = before appending with +=, so
            ' no text carries over from the previous batch.
            Dim strSQL As String

            ' The first BEGIN/COMMIT pair holds only session SET options, which stay in force for
            ' the later statements of the same batch. The schema change runs in the second
            ' transaction.
            strSQL = " BEGIN TRANSACTION" & vbCrLf
            strSQL += " SET QUOTED_IDENTIFIER ON" & vbCrLf
            strSQL += " SET TRANSACTION ISOLATION LEVEL SERIALIZABLE" & vbCrLf
            strSQL += " SET ARITHABORT ON" & vbCrLf
            strSQL += " SET NUMERIC_ROUNDABORT OFF" & vbCrLf
            strSQL += " SET CONCAT_NULL_YIELDS_NULL ON" & vbCrLf
            strSQL += " SET ANSI_NULLS ON" & vbCrLf
            strSQL += " SET ANSI_PADDING ON" & vbCrLf
            strSQL += " SET ANSI_WARNINGS ON" & vbCrLf
            strSQL += " COMMIT" & vbCrLf
            strSQL += " BEGIN TRANSACTION" & vbCrLf
            strSQL += " ALTER TABLE dbo.[Conta Corrente Assinada]" & vbCrLf
            ' The default constraint is dropped before the column because SQL Server will not drop
            ' a column that a default constraint still references.
            strSQL += " 	DROP CONSTRAINT [DF_Conta Corrente Assinada_Gravar em  Moviment]" & vbCrLf
            strSQL += " ALTER TABLE dbo.[Conta Corrente Assinada]" & vbCrLf
            strSQL += " 	DROP COLUMN [Gravar em  Moviment]" & vbCrLf
            strSQL += " COMMIT" & vbCrLf

            Call executeQuery(strSQL, False)

            'Contas Financeiras

            strSQL = " BEGIN TRANSACTION " & vbCrLf
            strSQL += " SET QUOTED_IDENTIFIER ON" & vbCrLf
            strSQL += " SET TRANSACTION ISOLATION LEVEL SERIALIZABLE" & vbCrLf
            strSQL += " SET ARITHABORT ON" & vbCrLf
            strSQL += " SET NUMERIC_ROUNDABORT OFF" & vbCrLf
            strSQL += " SET CONCAT_NULL_YIELDS_NULL ON" & vbCrLf
            strSQL += " SET ANSI_NULLS ON" & vbCrLf
            strSQL += " SET ANSI_PADDING ON" & vbCrLf
            strSQL += " SET ANSI_WARNINGS ON" & vbCrLf
            strSQL += " COMMIT" & vbCrLf
            strSQL += " BEGIN TRANSACTION" & vbCrLf
            ' Contas Financeiras is rebuilt on every run, not only when its layout differs.
            ' Constraint names are unique per schema, so both default constraints are dropped from
            ' the old table first; the same names are then added to the Tmp_ table.
            strSQL += " ALTER TABLE dbo.[Contas Financeiras]" & vbCrLf
            strSQL += " DROP CONSTRAINT [DF_Contas Financeiras_Conta Caixa]" & vbCrLf
            strSQL += " ALTER TABLE dbo.[Contas Financeiras]" & vbCrLf
            strSQL += " DROP CONSTRAINT [DF_Contas Financeiras_Marcar]" & vbCrLf
            ' Código Conta is the only NOT NULL column. Conta Caixa and Marcar are bit columns
            ' that get a default of 0 when a row is inserted without them.
            strSQL += " CREATE TABLE dbo.[Tmp_Contas Financeiras]" & vbCrLf
            strSQL += " (" & vbCrLf
            strSQL += " [Nome Conta] nvarchar(100) NULL," & vbCrLf
            strSQL += " Operador nvarchar(100) NULL," & vbCrLf
            strSQL += " [Data Atualização] datetime NULL," & vbCrLf
            strSQL += " Tecla nvarchar(1) NULL," & vbCrLf
            strSQL += " [Código Conta] int NOT NULL," & vbCrLf
            strSQL += " Loja int NULL," & vbCrLf
            strSQL += " Limite money NULL," & vbCrLf
            strSQL += " [Nome Agencia] nvarchar(100) NULL," & vbCrLf
            strSQL += " Agencia nvarchar(10) NULL," & vbCrLf
            strSQL += " [Conta Corrente] nvarchar(10) NULL," & vbCrLf
            strSQL += " [Conta Caixa] bit NULL," & vbCrLf
            strSQL += " Marcar bit NULL" & vbCrLf
            strSQL += " )  ON [PRIMARY]" & vbCrLf
            strSQL += " ALTER TABLE dbo.[Tmp_Contas Financeiras] ADD CONSTRAINT" & vbCrLf
            strSQL += " [DF_Contas Financeiras_Conta Caixa] DEFAULT (0) FOR [Conta Caixa]" & vbCrLf
            strSQL += " ALTER TABLE dbo.[Tmp_Contas Financeiras] ADD CONSTRAINT" & vbCrLf
            strSQL += " [DF_Contas Financeiras_Marcar] DEFAULT (0) FOR Marcar" & vbCrLf
            ' IF EXISTS skips the copy when the old table is empty. EXEC wraps the INSERT so it is
            ' compiled only when it runs, after Tmp_Contas Financeiras has been created earlier in
            ' the same batch.
            strSQL += " IF EXISTS(SELECT * FROM dbo.[Contas Financeiras])" & vbCrLf
            strSQL += " EXEC('INSERT INTO dbo.[Tmp_Contas Financeiras] ([Nome Conta], Operador, [Data Atualização], Tecla, [Código Conta], Loja, Limite, [Nome Agencia], Agencia, [Conta Corrente], [Conta Caixa], Marcar)" & vbCrLf
            strSQL += " SELECT [Nome Conta], Operador, [Data Atualização], Tecla, [Código Conta], Loja, Limite, [Nome Agencia], Agencia, [Conta Corrente], [Conta Caixa], Marcar FROM dbo.[Contas Financeiras] TABLOCKX')" & vbCrLf
            ' Dropping the original frees its name so sp_rename can give it to the copy. The
            ' renamed table keeps the DF_ constraint names added above.
            strSQL += " DROP TABLE dbo.[Contas Financeiras]" & vbCrLf
            strSQL += " EXECUTE sp_rename N'dbo.[Tmp_Contas Financeiras]', N'Contas Financeiras', 'OBJECT'" & vbCrLf
            strSQL += " COMMIT" & vbCrLf

            Call executeQuery(strSQL, False)

            ' Widens Observação to nvarchar(255) in the movement, cancelled-order and product
            ' tables and their Local copies, with one ALTER per call.
            Call executeQuery("ALTER TABLE [Movimentação] ALTER COLUMN [Observação] nvarchar(255);", False)
            Call executeQuery("ALTER TABLE [Pedidos Cancelados] ALTER COLUMN [Observação] nvarchar(255);", False)
            Call executeQuery("ALTER TABLE [Pedidos Cancelados Local] ALTER COLUMN [Observação] nvarchar(255);", False)
            Call executeQuery("ALTER TABLE [Produto] ALTER COLUMN [Observação] nvarchar(255);", False)
            Call executeQuery("ALTER TABLE [Produto Local] ALTER COLUMN [Observação] nvarchar(255);", False)
            Call executeQuery("ALTER TABLE [Produto Composições] ALTER COLUMN [Observação] nvarchar(255);", False)


            'código cliente
            strSQL = "UPDATE [Produto] "
            ' Matches each Produto row to a Conta Corrente Assinada row on the three values Nº
            ' Cupom, Data Caixa and Nº Caixa. For example, a Produto row with cupom 120 on caixa
            ' 2, with a given date and no client, takes the Código Cliente of the row with those
            ' same three values. Loja Cliente copies that Produto row's own Loja. The WHERE leaves
            ' rows that already have a client unchanged.
            strSQL += " SET [Código Cliente] = [Conta Corrente Assinada].[Código Cliente], [Loja Cliente] = [Produto].[Loja]"
            strSQL += " FROM [Produto] INNER JOIN"
            strSQL += " [Conta Corrente Assinada] ON [Produto].[Nº Cupom] = [Conta Corrente Assinada].[Nº Cupom] AND "
            strSQL += " [Produto].[Data Caixa] = [Conta Corrente Assinada].[Data Caixa] AND [Produto].[Nº Caixa] = [Conta Corrente Assinada].[Nº Caixa]"
            strSQL += " WHERE Produto.[Código Cliente] IS NULL"
            Call executeQuery(strSQL, False)
            'SANGRIA

            Call executeQuery("UPDATE [Caixa] SET [Tipo Pagamento] = 'SANGRIA DINHEIRO' WHERE [Tipo Pagamento] = 'SANGRIA'", False)
            ' The rename just above must run first. This filter matches only 'SANGRIA DINHEIRO',
            ' so rows still labelled 'SANGRIA' reach it only after renaming. Rows with a total of
            ' zero or more fail the < 0 test, so a second run changes nothing.
            Call executeQuery("UPDATE [Caixa] SET [Valor Líquido] = ABS([Valor Líquido]), [Valor Total] = ABS([Valor Total])" & _
                                " WHERE [Tipo Pagamento] = 'SANGRIA DINHEIRO' AND [Valor Total] < 0", False)
            ' Caixa Local gets the same sign correction as Caixa, with the same filter.
            Call executeQuery("UPDATE [Caixa Local] SET [Valor Líquido] = ABS([Valor Líquido]), [Valor Total] = ABS([Valor Total])" & _
                                " WHERE [Tipo Pagamento] = 'SANGRIA DINHEIRO' AND [Valor Total] < 0", False)

            ' Only Valor Banco Dados is tested. When it is negative, all three amounts in that row
            ' are made positive, and each keeps its own magnitude.
            Call executeQuery("UPDATE [Conciliação de Caixa] SET [Valor Apurado] = ABS([Valor Apurado])," & _
                                                                " [Valor Banco Dados] = ABS([Valor Banco Dados])," & _
                                                                " [Valor Apurado Original] = ABS([Valor Apurado Original])" & _
                                " WHERE [Tipo Pagamento] = 'SANGRIA DINHEIRO' AND [Valor Banco Dados] < 0", False)
            ' Maps the payment type 'PENDURA' to 'ASSINADA'. Recebimentos gets the same mapping
            ' below.
            Call executeQuery("UPDATE [Conciliação de Caixa] SET [Tipo Pagamento] = 'ASSINADA'" & _
                                " WHERE [Tipo Pagamento] = 'PENDURA'", False)


            ' Both Recebimentos renames run before financeiroCorrige is called. The sign fix for
            ' Recebimentos waits until after it.
            Call executeQuery("UPDATE [Recebimentos] SET [Tipo Pagamento] = 'ASSINADA' WHERE [Tipo Pagamento] = 'PENDURA'", False)
            Call executeQuery("UPDATE [Recebimentos] SET [Tipo Pagamento] = 'SANGRIA DINHEIRO' WHERE [Tipo Pagamento] = 'SANGRIA'", False)


            ' financeiroCorrige receives lcConexao. If it returns False, the function ends here
            ' with a False result, and no later step runs, including the Recebimentos sign fix.
            If Not financeiroCorrige(lcConexao) Then
                Exit Function
            End If

            ' Each value keeps its own figure. For example, total -80 and net -78 become 80 and 78.
            Call executeQuery("UPDATE [Recebimentos] SET [Valor Total] = ABS([Valor Total]), [Valor Líquido] = ABS([Valor Líquido])" & _
                                " WHERE [Tipo Pagamento] = 'SANGRIA DINHEIRO' AND [Valor Total] < 0", False)

            ' Raises Pontos Acumulados to at least Pontos. For example, 40 accumulated against 55
            ' points becomes 55, while 70 against 55 stays 70. A NULL on either side makes the
            ' comparison unknown, so those rows are not changed.
            Call executeQuery("UPDATE [Clientes] SET [Pontos Acumulados] = Pontos WHERE [Pontos Acumulados] < Pontos", False)

            'Preço Fornecedor
            If Not ComCls.CampoOptional(lcConexao, "SELECT [DATA_TYPE] FROM INFORMATION_SCHEMA.Columns" & _
                            " WHERE TABLE_NAME = 'Cotação de Preços' AND COLUMN_NAME = 'Preço Fornecedor4'", False, True, "DATA_TYPE") Then
                ' A False from CampoOptional ends the whole function with a False result. Every
                ' later lookup in this routine follows the same pattern.
                Exit Function
            End If


            ' The DATA_TYPE found by the lookup is read from ComCls.Retorno1 and compared after
            ' UCase, so case does not matter. Any other value starts the rebuild, and a blank
            ' result also differs from "MONEY", so it takes this branch too.
            If UCase(ComCls.Retorno1) <> "MONEY" Then


                strSQL = "BEGIN TRANSACTION" & vbCrLf
                strSQL += "SET QUOTED_IDENTIFIER ON" & vbCrLf
                strSQL += "SET TRANSACTION ISOLATION LEVEL SERIALIZABLE" & vbCrLf
                strSQL += "SET ARITHABORT ON" & vbCrLf
                strSQL += "SET NUMERIC_ROUNDABORT OFF" & vbCrLf
                strSQL += "SET CONCAT_NULL_YIELDS_NULL ON" & vbCrLf
                strSQL += "SET ANSI_NULLS ON" & vbCrLf
                strSQL += "SET ANSI_PADDING ON" & vbCrLf
                strSQL += "SET ANSI_WARNINGS ON" & vbCrLf
                strSQL += "COMMIT" & vbCrLf
                strSQL += "BEGIN TRANSACTION" & vbCrLf
                strSQL += "CREATE TABLE dbo.[Tmp_Cotação de Preços]" & vbCrLf
                strSQL += "	(" & vbCrLf
                ' Controle keeps its IDENTITY property in the new table. IDENTITY_INSERT is
                ' switched on below so the copied rows keep their original Controle numbers
                ' instead of being numbered again from 1.
                strSQL += "	Controle bigint NOT NULL IDENTITY (1, 1),	" & vbCrLf
                strSQL += "	[Código Cotação] bigint NULL," & vbCrLf
                strSQL += "	[Data Cotação] datetime NULL," & vbCrLf
                strSQL += "	[Código Produto] float(53) NULL," & vbCrLf
                strSQL += "	[Nome Produto] nvarchar(100) NULL," & vbCrLf
                strSQL += "	[Código Fornecedor1] int NULL," & vbCrLf
                strSQL += "	[Código Fornecedor2] int NULL," & vbCrLf
                strSQL += "	[Código Fornecedor3] int NULL," & vbCrLf
                strSQL += "	[Código Fornecedor4] int NULL," & vbCrLf
                strSQL += "	[Preço Fornecedor1] money NULL," & vbCrLf
                strSQL += "	[Preço Fornecedor2] money NULL," & vbCrLf
                strSQL += "	[Preço Fornecedor3] money NULL," & vbCrLf
                strSQL += "	[Preço Fornecedor4] money NULL," & vbCrLf
                strSQL += "	Grupo nvarchar(100) NULL," & vbCrLf
                strSQL += "	Subgrupo nvarchar(100) NULL," & vbCrLf
                strSQL += "	Vencedor int NULL," & vbCrLf
                strSQL += "	[Condição Pagamento] nvarchar(100) NULL," & vbCrLf
                strSQL += "	[Prazo Entrega] datetime NULL," & vbCrLf
                strSQL += "	Sugestão float(53) NULL," & vbCrLf
                strSQL += "	Encerrado bit NULL," & vbCrLf
                strSQL += "	Responsável nvarchar(100) NULL," & vbCrLf
                strSQL += "	[Preço Compra] money NULL," & vbCrLf
                strSQL += "	[Unidade Compra] nvarchar(50) NULL" & vbCrLf
                strSQL += "	)  ON [PRIMARY]" & vbCrLf
                strSQL += "SET IDENTITY_INSERT dbo.[Tmp_Cotação de Preços] ON" & vbCrLf
                strSQL += "IF EXISTS(SELECT * FROM dbo.[Cotação de Preços])" & vbCrLf
                strSQL += "	 EXEC('INSERT INTO dbo.[Tmp_Cotação de Preços] (Controle, [Código Cotação], [Data Cotação], [Código Produto], [Nome Produto], [Código Fornecedor1], [Código Fornecedor2], [Código Fornecedor3], [Código Fornecedor4], [Preço Fornecedor1], [Preço Fornecedor2], [Preço Fornecedor3], [Preço Fornecedor4], Grupo, Subgrupo, Vencedor, [Condição Pagamento], [Prazo Entrega], Sugestão, Encerrado, Responsável, [Preço Compra], [Unidade Compra])" & vbCrLf
                ' Only Preço Fornecedor4 goes through CONVERT(money, ...). Every other column is
                ' copied as it stands, in the same order as the INSERT column list.
                strSQL += "		SELECT Controle, [Código Cotação], [Data Cotação], [Código Produto], [Nome Produto], [Código Fornecedor1], [Código Fornecedor2], [Código Fornecedor3], [Código Fornecedor4], [Preço Fornecedor1], [Preço Fornecedor2], [Preço Fornecedor3], CONVERT(money, [Preço Fornecedor4]), Grupo, Subgrupo, Vencedor, [Condição Pagamento], [Prazo Entrega], Sugestão, Encerrado, Responsável, [Preço Compra], [Unidade Compra] FROM dbo.[Cotação de Preços] TABLOCKX')" & vbCrLf
                ' IDENTITY_INSERT can be on for only one table per session at a time. Turning it
                ' off here lets the new table generate Controle values itself again.
                strSQL += "SET IDENTITY_INSERT dbo.[Tmp_Cotação de Preços] OFF" & vbCrLf
                strSQL += "DROP TABLE dbo.[Cotação de Preços]" & vbCrLf
                strSQL += "EXECUTE sp_rename N'dbo.[Tmp_Cotação de Preços]', N'Cotação de Preços', 'OBJECT'" & vbCrLf
                strSQL += "COMMIT"

                Call executeQuery(strSQL, False)

            End If

            If Not ComCls.CampoOptional(lcConexao, "SELECT [DATA_TYPE] FROM INFORMATION_SCHEMA.Columns" & _
                            " WHERE TABLE_NAME = 'Tablitas' AND COLUMN_NAME = 'Data Operação'", False, True, "DATA_TYPE") Then
                Exit Function
            End If


            ' Same gate for Tablitas.[Data Operação]. Any type other than DATETIME, including a
            ' blank lookup result, starts the rebuild.
            If UCase(ComCls.Retorno1) <> "DATETIME" Then

                'Data Operação

                strSQL = "BEGIN TRANSACTION" & vbCrLf
                strSQL += "SET QUOTED_IDENTIFIER ON" & vbCrLf
                strSQL += "SET TRANSACTION ISOLATION LEVEL SERIALIZABLE" & vbCrLf
                strSQL += "SET ARITHABORT ON" & vbCrLf
                strSQL += "SET NUMERIC_ROUNDABORT OFF" & vbCrLf
                strSQL += "SET CONCAT_NULL_YIELDS_NULL ON" & vbCrLf
                strSQL += "SET ANSI_NULLS ON" & vbCrLf
                strSQL += "SET ANSI_PADDING ON" & vbCrLf
                strSQL += "SET ANSI_WARNINGS ON" & vbCrLf
                strSQL += "COMMIT" & vbCrLf
                strSQL += "BEGIN TRANSACTION" & vbCrLf
                strSQL += "CREATE TABLE dbo.Tmp_Tablitas" & vbCrLf
                strSQL += "	(" & vbCrLf
                strSQL += "	[Tablita Início] float(53) NULL," & vbCrLf
                strSQL += "	[Tablita Fim] float(53) NULL," & vbCrLf
                strSQL += "	[Tablita Atual] float(53) NULL," & vbCrLf
                strSQL += "	Operador nvarchar(50) NULL," & vbCrLf
                strSQL += "	[Data Operação] datetime NULL," & vbCrLf
                strSQL += "	[Código Funcionário] int NULL," & vbCrLf
                strSQL += "	Loja int NULL" & vbCrLf
                strSQL += "	)  ON [PRIMARY]" & vbCrLf
                strSQL += "IF EXISTS(SELECT * FROM dbo.Tablitas)" & vbCrLf
                strSQL += "	 EXEC('INSERT INTO dbo.Tmp_Tablitas ([Tablita Início], [Tablita Fim], [Tablita Atual], Operador, [Data Operação], [Código Funcionário], Loja)" & vbCrLf
                ' CONVERT(datetime, ...) turns the old Data Operação values into datetime during
                ' the copy. A value that SQL Server cannot read as a date makes this INSERT raise
                ' an error.
                strSQL += "		SELECT [Tablita Início], [Tablita Fim], [Tablita Atual], Operador, CONVERT(datetime, [Data Operação]), [Código Funcionário], Loja FROM dbo.Tablitas TABLOCKX')" & vbCrLf
                strSQL += "DROP TABLE dbo.Tablitas" & vbCrLf
                strSQL += "EXECUTE sp_rename N'dbo.Tmp_Tablitas', N'Tablitas', 'OBJECT'" & vbCrLf
                strSQL += "COMMIT"

                Call executeQuery(strSQL, False)

            End If
            'Zip Caixa
            If Not sRemoto Then

                ' The Caixa zip step runs only when sRemoto is False.
                fileZipCaixa()

            End If

            'funcionários

            Call executeQuery("UPDATE [Funcionários] SET [Acesso Tablita] = 0 WHERE [Acesso Tablita] IS NULL", False)


            ' Checks whether Produto has a Nº NFD column on lcConexao. INFORMATION_SCHEMA returns
            ' no row for a missing column, and the code treats a blank Retorno1 as that case.
            If Not ComCls.CampoOptional(lcConexao, "SELECT [DATA_TYPE] FROM INFORMATION_SCHEMA.Columns" & _
                            " WHERE TABLE_NAME = 'Produto' AND COLUMN_NAME = 'Nº NFD'", False, True, "DATA_TYPE") Then
                Exit Function
            End If


            If Trim(ComCls.Retorno1) = "" Then

                'produto
                strSQL = " BEGIN TRANSACTION"
                ' These fragments carry no vbCrLf. Each one starts with a space so the keywords
                ' stay apart once joined, and the batch goes out as a single line.
                strSQL += " SET QUOTED_IDENTIFIER ON"
                strSQL += " SET TRANSACTION ISOLATION LEVEL SERIALIZABLE"
                strSQL += " SET ARITHABORT ON"
                strSQL += " SET NUMERIC_ROUNDABORT OFF"
                strSQL += " SET CONCAT_NULL_YIELDS_NULL ON"
                strSQL += " SET ANSI_NULLS ON"
                strSQL += " SET ANSI_PADDING ON"
                strSQL += " SET ANSI_WARNINGS ON"
                strSQL += " COMMIT"
                strSQL += " BEGIN TRANSACTION"
                strSQL += " ALTER TABLE dbo.Produto ADD"
                strSQL += " [Nº NFD] nvarchar(255) NULL"
                strSQL += " COMMIT"

                Call executeQuery(strSQL, False)

            End If

            ' The same Nº NFD check runs again on ogConexao, so the column is added wherever each
            ' connection finds it missing. Here executeQuery receives True instead of False.
            If Not ComCls.CampoOptional(ogConexao, "SELECT [DATA_TYPE] FROM INFORMATION_SCHEMA.Columns" & _
                           " WHERE TABLE_NAME = 'Produto' AND COLUMN_NAME = 'Nº NFD'", False, True, "DATA_TYPE") Then
                Exit Function
            End If


            If Trim(ComCls.Retorno1) = "" Then

                strSQL = " BEGIN TRANSACTION"
                strSQL += " SET QUOTED_IDENTIFIER ON"
                strSQL += " SET TRANSACTION ISOLATION LEVEL SERIALIZABLE"
                strSQL += " SET ARITHABORT ON"
                strSQL += " SET NUMERIC_ROUNDABORT OFF"
                strSQL += " SET CONCAT_NULL_YIELDS_NULL ON"
                strSQL += " SET ANSI_NULLS ON"
                strSQL += " SET ANSI_PADDING ON"
                strSQL += " SET ANSI_WARNINGS ON"
                strSQL += " COMMIT"
                strSQL += " BEGIN TRANSACTION"
                strSQL += " ALTER TABLE dbo.Produto ADD"
                strSQL += " [Nº NFD] nvarchar(255) NULL"
                strSQL += " COMMIT"

                Call executeQuery(strSQL, True)

            End If

            'Produto Local

            If Not ComCls.CampoOptional(lcConexao, "SELECT [DATA_TYPE] FROM INFORMATION_SCHEMA.Columns" & _
                            " WHERE TABLE_NAME = 'Produto Local' AND COLUMN_NAME = 'Nº NFD'", False, True, "DATA_TYPE") Then
                Exit Function
            End If

            ' Produto Local gets the same two-connection check and ALTER as Produto: first
            ' lcConexao with False, then ogConexao with True.
            If Trim(ComCls.Retorno1) = "" Then

                strSQL = " BEGIN TRANSACTION"
                strSQL += " SET QUOTED_IDENTIFIER ON"
                strSQL += " SET TRANSACTION ISOLATION LEVEL SERIALIZABLE"
                strSQL += " SET ARITHABORT ON"
                strSQL += " SET NUMERIC_ROUNDABORT OFF"
                strSQL += " SET CONCAT_NULL_YIELDS_NULL ON"
                strSQL += " SET ANSI_NULLS ON"
                strSQL += " SET ANSI_PADDING ON"
                strSQL += " SET ANSI_WARNINGS ON"
                strSQL += " COMMIT"
                strSQL += " BEGIN TRANSACTION"
                strSQL += " ALTER TABLE dbo.[Produto Local] ADD"
                strSQL += " [Nº NFD] nvarchar(255) NULL"
                strSQL += " COMMIT"

                Call executeQuery(strSQL, False)

            End If

            If Not ComCls.CampoOptional(ogConexao, "SELECT [DATA_TYPE] FROM INFORMATION_SCHEMA.Columns" & _
                           " WHERE TABLE_NAME = 'Produto Local' AND COLUMN_NAME = 'Nº NFD'", False, True, "DATA_TYPE") Then
                Exit Function
            End If


            If Trim(ComCls.Retorno1) = "" Then

                strSQL = " BEGIN TRANSACTION"
                strSQL += " SET QUOTED_IDENTIFIER ON"
                strSQL += " SET TRANSACTION ISOLATION LEVEL SERIALIZABLE"
                strSQL += " SET ARITHABORT ON"
                strSQL += " SET NUMERIC_ROUNDABORT OFF"
                strSQL += " SET CONCAT_NULL_YIELDS_NULL ON"
                strSQL += " SET ANSI_NULLS ON"
                strSQL += " SET ANSI_PADDING ON"
                strSQL += " SET ANSI_WARNINGS ON"
                strSQL += " COMMIT"
                strSQL += " BEGIN TRANSACTION"
                strSQL += " ALTER TABLE dbo.[Produto Local] ADD"
                strSQL += " [Nº NFD] nvarchar(255) NULL"
                strSQL += " COMMIT"

                Call executeQuery(strSQL, True)

            End If


            If Not ComCls.CampoOptional(lcConexao, "SELECT [DATA_TYPE] FROM INFORMATION_SCHEMA.Columns" & _
                             " WHERE TABLE_NAME = 'Livros Fiscais' AND COLUMN_NAME = 'Loja'", False, True, "DATA_TYPE") Then
                Exit Function
            End If


            ' Livros Fiscais.Loja is replaced when its type is not INT. The column is dropped,
            ' added again as int NULL in a second batch, and then filled. The drop is committed
            ' before the add because both use the name Loja. Values in the old column are lost and
            ' replaced by the configured store.
            If UCase(ComCls.Retorno1) <> "INT" Then

                strSQL = "BEGIN TRANSACTION" & vbCrLf
                strSQL += "SET QUOTED_IDENTIFIER ON" & vbCrLf
                strSQL += "SET TRANSACTION ISOLATION LEVEL SERIALIZABLE" & vbCrLf
                strSQL += "SET ARITHABORT ON" & vbCrLf
                strSQL += "SET NUMERIC_ROUNDABORT OFF" & vbCrLf
                strSQL += "SET CONCAT_NULL_YIELDS_NULL ON" & vbCrLf
                strSQL += "SET ANSI_NULLS ON" & vbCrLf
                strSQL += "SET ANSI_PADDING ON" & vbCrLf
                strSQL += "SET ANSI_WARNINGS ON" & vbCrLf
                strSQL += "COMMIT" & vbCrLf
                strSQL += "BEGIN TRANSACTION" & vbCrLf
                strSQL += "ALTER TABLE dbo.[Livros Fiscais]" & vbCrLf
                strSQL += "	DROP COLUMN Loja" & vbCrLf
                strSQL += "COMMIT"

                Call executeQuery(strSQL, False)

                strSQL = "BEGIN TRANSACTION" & vbCrLf
                strSQL += "SET QUOTED_IDENTIFIER ON" & vbCrLf
                strSQL += "SET TRANSACTION ISOLATION LEVEL SERIALIZABLE" & vbCrLf
                strSQL += "SET ARITHABORT ON" & vbCrLf
                strSQL += "SET NUMERIC_ROUNDABORT OFF" & vbCrLf
                strSQL += "SET CONCAT_NULL_YIELDS_NULL ON" & vbCrLf
                strSQL += "SET ANSI_NULLS ON" & vbCrLf
                strSQL += "SET ANSI_PADDING ON" & vbCrLf
                strSQL += "SET ANSI_WARNINGS ON" & vbCrLf
                strSQL += "COMMIT" & vbCrLf
                strSQL += "BEGIN TRANSACTION" & vbCrLf
                strSQL += "ALTER TABLE dbo.[Livros Fiscais] ADD" & vbCrLf
                strSQL += "	Loja int NULL" & vbCrLf
                strSQL += "COMMIT"

                Call executeQuery(strSQL, False)

                ' The UPDATE has no WHERE, so every row gets the same store number. That number
                ' comes from lojaConfig, passed through ComCls.C_numCampo, and is joined straight
                ' into the statement text.
                strSQL = "UPDATE [Livros Fiscais] SET [Loja] = " & ComCls.C_numCampo(lojaConfig, False)

                Call executeQuery(strSQL, False)


            End If

            If Not ComCls.CampoOptional(lcConexao, "SELECT [DATA_TYPE] FROM INFORMATION_SCHEMA.Columns" & _
                             " WHERE TABLE_NAME = 'Livros Fiscais Local' AND COLUMN_NAME = 'Loja'", False, True, "DATA_TYPE") Then
                Exit Function
            End If


            ' Same drop, re-add and fill sequence for Livros Fiscais Local, gated by the same INT
            ' check.
            If UCase(ComCls.Retorno1) <> "INT" Then

                strSQL = "BEGIN TRANSACTION" & vbCrLf
                strSQL += "SET QUOTED_IDENTIFIER ON" & vbCrLf
                strSQL += "SET TRANSACTION ISOLATION LEVEL SERIALIZABLE" & vbCrLf
                strSQL += "SET ARITHABORT ON" & vbCrLf
                strSQL += "SET NUMERIC_ROUNDABORT OFF" & vbCrLf
                strSQL += "SET CONCAT_NULL_YIELDS_NULL ON" & vbCrLf
                strSQL += "SET ANSI_NULLS ON" & vbCrLf
                strSQL += "SET ANSI_PADDING ON" & vbCrLf
                strSQL += "SET ANSI_WARNINGS ON" & vbCrLf
                strSQL += "COMMIT" & vbCrLf
                strSQL += "BEGIN TRANSACTION" & vbCrLf
                strSQL += "ALTER TABLE dbo.[Livros Fiscais Local]" & vbCrLf
                strSQL += "	DROP COLUMN Loja" & vbCrLf
                strSQL += "COMMIT"

                Call executeQuery(strSQL, False)

                strSQL = "BEGIN TRANSACTION" & vbCrLf
                strSQL += "SET QUOTED_IDENTIFIER ON" & vbCrLf
                strSQL += "SET TRANSACTION ISOLATION LEVEL SERIALIZABLE" & vbCrLf
                strSQL += "SET ARITHABORT ON" & vbCrLf
                strSQL += "SET NUMERIC_ROUNDABORT OFF" & vbCrLf
                strSQL += "SET CONCAT_NULL_YIELDS_NULL ON" & vbCrLf
                strSQL += "SET ANSI_NULLS ON" & vbCrLf
                strSQL += "SET ANSI_PADDING ON" & vbCrLf
                strSQL += "SET ANSI_WARNINGS ON" & vbCrLf
                strSQL += "COMMIT" & vbCrLf
                strSQL += "BEGIN TRANSACTION" & vbCrLf
                strSQL += "ALTER TABLE dbo.[Livros Fiscais Local] ADD" & vbCrLf
                strSQL += "	Loja int NULL" & vbCrLf
                strSQL += "COMMIT"

                Call executeQuery(strSQL, False)

                ' As above, every row of Livros Fiscais Local receives the single configured store
                ' number.
                strSQL = "UPDATE [Livros Fiscais Local] SET [Loja] = " & ComCls.C_numCampo(lojaConfig, False)

                Call executeQuery(strSQL, False)

            End If

            If Not sRemoto Then

                ' Folder setup runs only for a non-remote call. The parent folder is handled
                ' before its Historico subfolder, and the parent is then shared under the name
                ' Clientes.
                ComCls.VerificaDiretorio("C:\Ms\SelleRioNet\Dados\Clientes")
                ComCls.VerificaDiretorio("C:\Ms\SelleRioNet\Dados\Clientes\Historico")

                ComCls.CompartilhaPath("C:\Ms\SelleRioNet\Dados\Clientes", "Clientes")

            End If

            ' The Entrega Ultimo Pedido move runs only for a non-remote call whose two configured
            ' sources differ. The sources are compared case-insensitively, so names differing only
            ' in case count as equal and skip the move.
            If Not sRemoto And Not LCase(sourceConfigS) = LCase(sourceConfig) Then

                ' TOP 1 only tests whether the local table has any row. A blank result skips the
                ' move.
                If Not ComCls.CampoOptional(lcConexao, "SELECT TOP 1 [Código Cliente] FROM [Entrega Ultimo Pedido]", False, True, "Código Cliente") Then
                    Exit Function
                End If

                If Trim(ComCls.Retorno1) <> "" Then

                    ' Copies every row into the same table under the [sourceConfigS].[baseConfigS]
                    ' four-part name, then empties the local table. The DELETE comes after the
                    ' INSERT so rows are copied before they are removed. SELECT * relies on both
                    ' tables having the same columns in the same order.
                    executeQuery("INSERT INTO [" & sourceConfigS & "].[" & baseConfigS & "].dbo.[Entrega Ultimo Pedido] SELECT * FROM [" & sourceConfig & "].[" & baseConfig & "].dbo.[Entrega Ultimo Pedido]", False)
                    Call executeQuery("DELETE FROM [Entrega Ultimo Pedido]", False)

                End If


            End If

            'CFOP

            If Not ComCls.CampoOptional(lcConexao, "SELECT [CHARACTER_MAXIMUM_LENGTH] FROM INFORMATION_SCHEMA.Columns" & _
                            " WHERE TABLE_NAME = 'CFOP' AND COLUMN_NAME = 'Nome CFOP'", False, True, "CHARACTER_MAXIMUM_LENGTH") Then
                Exit Function
            End If

            ' The length gate makes the rebuild happen once. A Nome CFOP of nvarchar(255) gives
            ' 255 < 500 and is rebuilt; after the rebuild the length reads 500, and the step is
            ' skipped.
            If ComCls.C_dblCampo(ComCls.Retorno1) < 500 Then
                strSQL = "BEGIN TRANSACTION" & vbCrLf
                strSQL += "SET QUOTED_IDENTIFIER ON" & vbCrLf
                strSQL += "SET TRANSACTION ISOLATION LEVEL SERIALIZABLE" & vbCrLf
                strSQL += "SET ARITHABORT ON" & vbCrLf
                strSQL += "SET NUMERIC_ROUNDABORT OFF" & vbCrLf
                strSQL += "SET CONCAT_NULL_YIELDS_NULL ON" & vbCrLf
                strSQL += "SET ANSI_NULLS ON" & vbCrLf
                strSQL += "SET ANSI_PADDING ON" & vbCrLf
                strSQL += "SET ANSI_WARNINGS ON" & vbCrLf
                strSQL += "COMMIT" & vbCrLf
                strSQL += "BEGIN TRANSACTION" & vbCrLf
                strSQL += "ALTER TABLE dbo.CFOP" & vbCrLf
                ' The default constraint is dropped from the old table so its name can be reused
                ' on Tmp_CFOP. There it again fills Data Atualização with getdate().
                strSQL += "	DROP CONSTRAINT [DF_CFOP_Data Atualização]" & vbCrLf
                strSQL += "CREATE TABLE dbo.Tmp_CFOP" & vbCrLf
                strSQL += "	(" & vbCrLf
                strSQL += "	[Código CFOP] nvarchar(50) NULL," & vbCrLf
                strSQL += "	[Nome CFOP] nvarchar(500) NULL," & vbCrLf
                strSQL += "	[Data Atualização] datetime NULL," & vbCrLf
                strSQL += "	Operador nvarchar(50) NULL" & vbCrLf
                strSQL += "	)  ON [PRIMARY]" & vbCrLf
                strSQL += "ALTER TABLE dbo.Tmp_CFOP ADD CONSTRAINT" & vbCrLf
                strSQL += "	[DF_CFOP_Data Atualização] DEFAULT (getdate()) FOR [Data Atualização]" & vbCrLf
                strSQL += "IF EXISTS(SELECT * FROM dbo.CFOP)" & vbCrLf
                strSQL += "	 EXEC('INSERT INTO dbo.Tmp_CFOP ([Código CFOP], [Nome CFOP], [Data Atualização], Operador)" & vbCrLf
                ' CONVERT(nvarchar(500), ...) widens Nome CFOP during the copy. The other three
                ' columns are copied unchanged.
                strSQL += "		SELECT [Código CFOP], CONVERT(nvarchar(500), [Nome CFOP]), [Data Atualização], Operador FROM dbo.CFOP TABLOCKX')" & vbCrLf
                strSQL += "DROP TABLE dbo.CFOP" & vbCrLf
                strSQL += "EXECUTE sp_rename N'dbo.Tmp_CFOP', N'CFOP', 'OBJECT'" & vbCrLf
                strSQL += "COMMIT"
                Call executeQuery(strSQL, False)
            End If

            'Nº BNF
            strSQL = "BEGIN TRANSACTION" & vbCrLf
            strSQL += "SET QUOTED_IDENTIFIER ON" & vbCrLf
            strSQL += "SET TRANSACTION ISOLATION LEVEL SERIALIZABLE" & vbCrLf
            strSQL += "SET ARITHABORT ON" & vbCrLf
            strSQL += "SET NUMERIC_ROUNDABORT OFF" & vbCrLf
            strSQL += "SET CONCAT_NULL_YIELDS_NULL ON" & vbCrLf
            strSQL += "SET ANSI_NULLS ON" & vbCrLf
            strSQL += "SET ANSI_PADDING ON" & vbCrLf
            strSQL += "SET ANSI_WARNINGS ON" & vbCrLf
            strSQL += "COMMIT" & vbCrLf
            strSQL += "BEGIN TRANSACTION" & vbCrLf
            ' Adds a default of 0 for Bloqueado, so a row inserted into Nº BNF Atual without a
            ' Bloqueado value gets 0. This step runs on every call, with no INFORMATION_SCHEMA
            ' gate before it.
            strSQL += "ALTER TABLE dbo.[Nº BNF Atual] ADD CONSTRAINT" & vbCrLf
            strSQL += "	[DF_Nº BNF Atual_Bloqueado] DEFAULT 0 FOR Bloqueado" & vbCrLf
            strSQL += "COMMIT" & vbCrLf

            Call executeQuery(strSQL, False)

            ' Reached only when no step exited early and no exception was thrown.
            fieldsCorrige = True

        Catch ex As Exception
            ' Any exception shows its message in a message box and leaves the result False.
            ' Batches already sent are not rolled back here.
            MsgBox(ex.Message)
        End Try

    End Function

#End Region

End Class
