-- The reference database "SELLERIONET ORIGINAL" as an upgrade finds it (after common.sql).
CREATE TABLE [Estoque] ([Loja] int NULL, [Código Produto] int NULL, [Nome Produto] nvarchar(100) NULL, [Subgrupo] nvarchar(50) NULL, [Ordem Touch] int NULL, [Não exibir no Cardápio] bit NULL, [Mais Vendidos] bit NULL, [Texto Botão Touch] nvarchar(50) NULL, [Bloquear Preço] bit NULL, [Exige Observação] bit NULL, [IAT] nvarchar(1) NULL, [Código Barras] nvarchar(30) NOT NULL DEFAULT (''), [Peso] decimal(10, 3) NULL, [Descrição] nvarchar(max) NULL, [Unidade] nvarchar(5) NOT NULL)
CREATE TABLE [CFOP] ([Código CFOP] nvarchar(50) NULL, [Nome CFOP] nvarchar(500) NULL, [Data Atualização] datetime NULL CONSTRAINT [DF_CFOP_Data Atualização] DEFAULT (getdate()), [Operador] nvarchar(50) NULL)
CREATE TABLE [Cotação de Preços] ([Controle] bigint IDENTITY (1, 1) NOT NULL, [Código Cotação] bigint NULL, [Data Cotação] datetime NULL, [Código Produto] float NULL, [Nome Produto] nvarchar(100) NULL, [Código Fornecedor1] int NULL, [Código Fornecedor2] int NULL, [Código Fornecedor3] int NULL, [Código Fornecedor4] int NULL, [Preço Fornecedor1] money NULL, [Preço Fornecedor2] money NULL, [Preço Fornecedor3] money NULL, [Preço Fornecedor4] money NULL, [Grupo] nvarchar(100) NULL, [Subgrupo] nvarchar(100) NULL, [Vencedor] int NULL, [Condição Pagamento] nvarchar(100) NULL, [Prazo Entrega] datetime NULL, [Sugestão] float NULL, [Encerrado] bit NULL, [Responsável] nvarchar(100) NULL, [Preço Compra] money NULL, [Unidade Compra] nvarchar(50) NULL)
CREATE TABLE [Cartoes Presente] ([Código] int IDENTITY (1, 1) NOT NULL PRIMARY KEY, [Nome] nvarchar(60) NOT NULL DEFAULT (''), [Valor] money NULL DEFAULT ((0)), [Ativo] bit NULL DEFAULT ((1)), [Data Cadastro] datetime NULL DEFAULT (getdate()))
CREATE TABLE [Vales Troca] ([Número] int NOT NULL PRIMARY KEY, [Controle] int IDENTITY (1, 1) NOT NULL, [Valor] decimal(10, 2) NULL, [Observação] nvarchar(max) NULL)
INSERT INTO [Funcionarios Cadastro Telas] VALUES (1, 'Vendas')
INSERT INTO [Tef Funções ADM] VALUES (1, 'Cancelamento')
INSERT INTO [TEFADM] VALUES (1, 'Administrativo')
INSERT INTO [IBGE Municipio] VALUES (3550308, 'São Paulo')
INSERT INTO [IBGE UF] VALUES (35, 'SP', 'São Paulo')
INSERT INTO [IBGE UF] VALUES (33, 'RJ', 'Rio de Janeiro')
INSERT INTO [Tabelas Copiar Local] VALUES ('Estoque', 1)
INSERT INTO [Tabelas Copiar Local] VALUES ('Clientes', 2)
INSERT INTO [Motivo Almoxarifado] VALUES ('Quebra')
INSERT INTO [Configurações Geral] VALUES (1, 'Loja Modelo')
INSERT INTO [Configurações Balcão] VALUES (1, 10)
INSERT INTO [CFOP] ([Código CFOP], [Nome CFOP]) VALUES ('5102', 'Venda de mercadoria')
INSERT INTO [Hardlocks] VALUES ('HL-1')
INSERT INTO [Recebimentos] VALUES ('2024-01-02', 1, 1, 1, 1, 'DINHEIRO', 10, 10)
INSERT INTO [Estoque] ([Loja], [Código Produto], [Nome Produto], [Subgrupo], [Bloquear Preço], [Unidade]) VALUES (1, 1, 'AGUA', 'BEBIDAS', NULL, 'UN')
GO
CREATE PROCEDURE [dbo].[Vendas_Loja] @Loja int AS
SELECT COUNT(*) FROM [SELLERIONET].dbo.[Produto] WHERE [Loja] = @Loja
