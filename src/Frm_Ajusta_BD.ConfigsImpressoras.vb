' Holds maintenance routines for the database-adjustment form. They rewrite the ECF serial of each
' fiscal-book row, compress and remove printed cash-closing text files, move cash withdrawals into
' the cash-payment totals of Recebimentos, fill empty configuration tables from a reference
' database, and rebuild the printer control-code table. Each function starts at False and reaches
' True only after its last step, so an exception shows its message and leaves False. ajusteConfigs
' drives OriginalConfig once per table. impressoraAllCadastro empties ImpressorasCodigos and calls
' impressoraCadastro per model, which inserts codes through ImpressoraCodigo and then lets
' impressoraFoto store an image on that model's row.
Imports System.IO
Imports System.Data.SqlClient

Partial Public Class Frm_Ajusta_BD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads every Livros Fiscais row in Contador order and writes each serial number back to
    ''' itself after formatting through ComCls.C_strCampo, keyed by Contador.
    ''' </summary>
    Private Function ajustaCampoSerieECF(ByVal StringConnL As String) As Boolean
        ajustaCampoSerieECF = False

        Try
            Dim sql As String
            Dim cn As New SqlConnection(StringConnL)
            Dim cmd As New SqlCommand("SELECT [Nº Serie ECF], [Contador] FROM [Livros Fiscais] ORDER BY [Contador]", cn)
            Dim sdr As SqlDataReader
            Dim sdrWhile As SqlDataReader
            Dim cn2 As SqlConnection
            Dim cmd2 As SqlCommand

            cn.Open()
            sdr = cmd.ExecuteReader

            ' A second connection is needed because cn stays busy with the open reader sdr, and a
            ' SqlConnection cannot run another command while a reader is open on it.
            cn2 = New SqlConnection(StringConnL)

            While sdr.Read()
                ' A row whose serial or Contador is null is skipped; both tests are always
                ' evaluated because And does not short-circuit.
                If Not IsDBNull(sdr("Nº Serie ECF")) And Not IsDBNull(sdr("Contador")) Then
                    sql = "UPDATE [Livros Fiscais] SET [Nº Serie ECF] = " + ComCls.C_strCampo(sdr("Nº Serie ECF"), False, 1, False) + " WHERE [Contador] = " + ComCls.C_numCampo(sdr("Contador"), False)
                    cmd2 = New SqlCommand(sql, cn2)

                    ' cn2 is opened on the first update and then reused by every later command,
                    ' each of which is a new SqlCommand on that same connection.
                    If cmd2.Connection.State = ConnectionState.Closed Then
                        cmd2.Connection.Open()
                    End If

                    ' The UPDATE is sent through ExecuteReader and returns no rows; the reader is
                    ' closed at once so cn2 is free for the next row.
                    sdrWhile = cmd2.ExecuteReader(CommandBehavior.KeyInfo)
                    sdrWhile.Close()
                    sdrWhile = Nothing
                    cmd2.Dispose()
                End If
            End While

            ' The reader is closed before cn because the connection that owns a reader should not
            ' be closed while it is still reading.
            If sdr.IsClosed = False Then
                sdr.Close()
            End If

            If cn2.State = ConnectionState.Open Then
                cn2.Close()
            End If

            If cn.State = ConnectionState.Open Then
                cn.Close()
            End If

            ajustaCampoSerieECF = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Zips every LJ*.txt file in the fixed closings folder into a same-named .zip in that folder,
    ''' using the form's axZip and zipConfig, then deletes the text file; a missing folder returns
    ''' True having done nothing.
    ''' </summary>
    Private Function fileZipCaixa() As Boolean
        fileZipCaixa = False

        Try
            Dim caminho As String = "C:\Ms\SelleRioNet\Dados\Fechamentos\Impressos\"
            Dim diCaminho As New DirectoryInfo(caminho)
            Dim nNome As String
            Dim nNomeSemExtensao As String

            If diCaminho.Exists() Then
                For Each aFile As FileInfo In diCaminho.GetFiles("LJ*.txt")
                    nNome = aFile.Name
                    ' Cuts the last four characters, the extension, from the name: "LJ0012.txt"
                    ' (10 chars) becomes Mid(…,1,6) = "LJ0012", so the archive is "LJ0012.zip".
                    nNomeSemExtensao = Mid(nNome, 1, Len(nNome) - 4)
                    ' The first failed compression ends the loop with False; files handled earlier
                    ' stay zipped and deleted, and the failing file and later ones are left as
                    ' they were.
                    If Not ZipaArquivo(axZip, caminho, nNomeSemExtensao + ".zip", caminho, aFile.Name, zipConfig) Then
                        fileZipCaixa = False
                        Exit Function
                    End If
                    ' A text file is deleted only after its own archive was created.
                    If System.IO.File.Exists(caminho + aFile.Name) Then
                        System.IO.File.Delete(caminho + aFile.Name)
                    End If
                Next
            End If
            fileZipCaixa = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Groups Recebimentos by date, store, cash number, period and closing number. For each group
    ''' it adds the negative withdrawal total into the group's cash rows and then makes those
    ''' withdrawal rows positive.
    ''' </summary>
    Private Function financeiroCorrige(ByVal Conexao As String) As Boolean
        financeiroCorrige = False

        Try
            Dim sql As String
            Dim cnOrigem As SqlConnection
            Dim cmdOrigem As SqlCommand
            Dim sdr As SqlDataReader

            cnOrigem = New SqlConnection(Conexao)

            sql = "SELECT "

            sql += "C.[Data Caixa], C.Loja, C.[Nº Caixa], C.[Período], C.[Nº Fechamento], "

            ' Total of the group's DINHEIRO rows, matched on all five grouping columns.
            sql += "(SELECT SUM([Valor Total]) FROM Recebimentos WHERE [Data Caixa] = C.[Data Caixa] AND [Nº Caixa] = C.[Nº Caixa] AND [Período] = C.[Período] AND [Nº Fechamento] = C.[Nº Fechamento] AND [Tipo Pagamento] = 'DINHEIRO' AND Loja = C.Loja) 'DINHEIRO', "

            ' Only negative SANGRIA DINHEIRO values are summed, so a group whose withdrawals are
            ' already positive gets null here.
            sql += "(SELECT SUM([Valor Total]) FROM Recebimentos WHERE [Data Caixa] = C.[Data Caixa] AND [Nº Caixa] = C.[Nº Caixa] AND [Período] = C.[Período] AND [Nº Fechamento] = C.[Nº Fechamento] AND [Tipo Pagamento] = 'SANGRIA DINHEIRO' AND Loja = C.Loja AND [Valor Total] < 0) 'SANGRIA DINHEIRO' "

            sql += "FROM Recebimentos C "

            sql += "GROUP BY C.[Data Caixa], C.Loja, C.[Nº Caixa], C.[Período], C.[Nº Fechamento] "

            sql += "ORDER BY C.[Data Caixa]"
            logbd(sql, False)

            cmdOrigem = New SqlCommand(sql, cnOrigem)
            ' A timeout of 0 lets the grouping query run with no time limit.
            cmdOrigem.CommandTimeout = 0
            cnOrigem.Open()
            sdr = cmdOrigem.ExecuteReader
            While sdr.Read
                ' Skipping a null withdrawal sum is what makes reruns harmless: after a pass the
                ' withdrawals are positive, the sum is null and the group is left alone.
                If Not IsDBNull(sdr("SANGRIA DINHEIRO")) And Not IsDBNull(sdr("Data Caixa")) And Not IsDBNull(sdr("Nº Caixa")) And Not IsDBNull(sdr("Período")) And Not IsDBNull(sdr("Loja")) And Not IsDBNull(sdr("Nº Fechamento")) Then
                    sql = "UPDATE Recebimentos SET "

                    ' Subtracting the negative sum adds its size: with a sum of -50 and a cash row
                    ' of 200, SQL Server computes both columns from pre-update values, so Valor
                    ' Total and Valor Líquido both become 250. Every DINHEIRO row in the group
                    ' receives the full amount.
                    sql = sql & "[Valor Total] = [Valor Total] - " & ComCls.C_numCampo(sdr("SANGRIA DINHEIRO"), False) & _
                            ", [Valor Líquido] = [Valor Total] - " & ComCls.C_numCampo(sdr("SANGRIA DINHEIRO"), False)

                    ' Only the date goes through C_dateCampo; the numeric key values are
                    ' concatenated as read.
                    sql = sql + " WHERE [Tipo Pagamento] = 'DINHEIRO' AND " & _
                                "[Data Caixa] = " & ComCls.C_dateCampo(sdr("Data Caixa")) & " AND " & _
                                "[Nº Caixa] = " & sdr("Nº Caixa") & " AND " & _
                                "[Período] = " & sdr("Período") & " AND " & _
                                "Loja = " & sdr("Loja") & " AND [Nº Fechamento] = " & sdr("Nº Fechamento")

                    ' A failed update closes the reading connection and returns False; groups
                    ' already changed keep their changes.
                    If Not executeQuery(sql, False) Then
                        financeiroCorrige = False
                        cnOrigem.Close()
                        Exit Function
                    End If

                    sql = "UPDATE Recebimentos SET "

                    ' Making the group's withdrawal rows positive after their total was moved
                    ' stops the next run from moving it again.
                    sql += "[Valor Total] = ABS([Valor Total]), [Valor Líquido] = ABS([Valor Líquido]) "

                    sql = sql + " WHERE [Tipo Pagamento] = 'SANGRIA DINHEIRO' AND " & _
                                "[Data Caixa] = " & ComCls.C_dateCampo(sdr("Data Caixa")) & " AND " & _
                                "[Nº Caixa] = " & sdr("Nº Caixa") & " AND " & _
                                "[Período] = " & sdr("Período") & " AND " & _
                                "Loja = " & sdr("Loja") & " AND [Nº Fechamento] = " & sdr("Nº Fechamento")

                    If Not executeQuery(sql, False) Then
                        financeiroCorrige = False
                        cnOrigem.Close()
                        Exit Function
                    End If
                End If
            End While
            cnOrigem.Close()

            financeiroCorrige = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Fills table tb only when it is empty on lcConexao; a table that already has any row returns
    ''' True untouched. A failed read returns False.
    ''' </summary>
    Private Function OriginalConfig(ByVal tb As String, ByVal bd As String) As Boolean
        OriginalConfig = False

        Try
            Dim sql As String
            Dim dsCon As New DataSet
            Dim Campos As String

            If Not ComCls.RetornaConsulta(dsCon, lcConexao, "SELECT * FROM [" & tb & "]", False) Then
                Return False
            End If

            If dsCon.Tables(0).Rows.Count <> 0 Then
                Return True
            End If

            ' The same column list is used on both sides of the INSERT … SELECT, so values line up
            ' by position.
            Campos = ComCls.PreparaCamposInsert(lcConexao, tb)

            ' Copies from the same-named table in the SELLERIONET ORIGINAL database, reached
            ' through the four-part name whose server part is sourceConfig, into database bd.
            sql = "INSERT INTO [" & bd & "].dbo.[" & tb & "] (" & Campos & ") SELECT " & Campos & " FROM [" & sourceConfig & "].[SELLERIONET ORIGINAL].dbo.[" & tb & "]"

            ' The insert's result is not checked, so the function returns True even if the copy
            ' did not run.
            executeQuery(sql, False)

            OriginalConfig = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Runs OriginalConfig for each configuration table plus Mega_b, TSNCLJA0 and NFe. Their
    ''' results are not checked, so one failing table does not stop the rest.
    ''' </summary>
    Private Function ajusteConfigs(ByVal bd As String) As Boolean
        ajusteConfigs = False

        Try
            ' Configurações Balcão
            OriginalConfig("Configurações Balcão", bd)
            ' Configurações Boqueta
            OriginalConfig("Configurações Boqueta", bd)
            ' Configurações Cartão
            OriginalConfig("Configurações Cartão", bd)
            ' Configurações Compras
            OriginalConfig("Configurações Compras", bd)
            ' Configurações Conta
            OriginalConfig("Configurações Conta", bd)
            ' Configurações Controles
            OriginalConfig("Configurações Controles", bd)
            ' Configurações Entrega
            OriginalConfig("Configurações Entrega", bd)
            ' Configurações Fechamento Caixa
            OriginalConfig("Configurações Fechamento Caixa", bd)
            ' Configurações Financeiro
            OriginalConfig("Configurações Financeiro", bd)
            ' Configurações Geral
            OriginalConfig("Configurações Geral", bd)
            ' Configurações Multilojas
            OriginalConfig("Configurações Multilojas", bd)
            ' Configurações Periféricos
            OriginalConfig("Configurações Periféricos", bd)
            ' Configurações Rede
            OriginalConfig("Configurações Rede", bd)
            ' Configurações Vendas
            OriginalConfig("Configurações Vendas", bd)
            ' G-ECF Configurações
            OriginalConfig("G-ECF Configurações", bd)
            ' Configurações Monitor
            OriginalConfig("Configurações Monitor", bd)

            ' Tabela Mega_b
            OriginalConfig("Mega_b", bd)

            OriginalConfig("TSNCLJA0", bd)

            OriginalConfig("NFe", bd)

            ajusteConfigs = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Empties ImpressorasCodigos first, so afterwards the table holds only the models listed here.
    ''' If that delete fails, nothing is inserted and the result is False.
    ''' </summary>
    Private Function impressoraAllCadastro(ByVal cn As String) As Boolean
        impressoraAllCadastro = False

        Try
            If Not ComCls.QueryExecuteBD(cn, "DELETE FROM ImpressorasCodigos", False) Then
                Exit Function
            End If
            ' Arguments run model, expanded code, normal code, partial cut, full cut, image path,
            ' logo. The result of each call is ignored, so one failing model does not stop the
            ' others.
            impressoraCadastro(cn, "EPSON TM200", Chr(27) + "!" + Chr(33), Chr(27) + "!" + Chr(1), "", "", "C:\Ms\SelleRioNet\imagens\Impressoras\EpsonTM200.jpg", "")
            impressoraCadastro(cn, "CITIZEN 270", Chr(27) + "! ", Chr(27) + "!" + Chr(1), "", "", "C:\Ms\SelleRioNet\imagens\Impressoras\CBM270.jpg", "")
            impressoraCadastro(cn, "MECAF 402", Chr(27) + "A", Chr(27) + "B", Chr(16), Chr(17), "C:\Ms\SelleRioNet\imagens\Impressoras\MecafIM402.jpg", "")

            impressoraCadastro(cn, "EPSON TM88", Chr(27) + "! ", Chr(27) + "!" + Chr(2), Chr(27) + "i", Chr(27) + "m", "C:\Ms\SelleRioNet\imagens\Impressoras\EpsonTM88.jpg", "")
            impressoraCadastro(cn, "BEMATECH", Chr(27) + "W1", Chr(27) + "W0", Chr(27) + "m", Chr(27) + "i", "C:\Ms\SelleRioNet\imagens\Impressoras\Bematech.jpg", "")
            impressoraCadastro(cn, "BEMATECH 2000 TH", Chr(27) + "W1", Chr(27) + "W0", Chr(27) + "m", Chr(27) + "i", "C:\Ms\SelleRioNet\imagens\Impressoras\bematech200th.jpg", "")

            ' The only model given a non-empty logo sequence.
            impressoraCadastro(cn, "BEMATECH 4000 TH", Chr(27) + "W1", Chr(27) + "W0", Chr(27) + "m", Chr(27) + "i", "C:\Ms\SelleRioNet\imagens\Impressoras\bematech4000th.jpg", Chr(28) + "p" + Chr(1) + Chr(0))
            impressoraCadastro(cn, "ELGIN WIND", Chr(27) + "W1", Chr(27) + "W0", Chr(27) + "m", Chr(27) + "i", "C:\Ms\SelleRioNet\imagens\Impressoras\ElginWind.jpg", "")
            impressoraCadastro(cn, "DARUMA FS300", Chr(14), Chr(20), "", "", "C:\Ms\SelleRioNet\imagens\Impressoras\Daruma300.jpg", "")

            impressoraCadastro(cn, "DARUMA DS600", Chr(14), Chr(20), Chr(27) + "m", Chr(27) + "m", "C:\Ms\SelleRioNet\imagens\Impressoras\Daruma600.jpg", "")

            impressoraCadastro(cn, "MECAF MATRICIAL", Chr(27) + "W1", Chr(27) + "W0", "", "", "C:\Ms\SelleRioNet\imagens\Impressoras\MecafMatricial.jpg", "")
            impressoraCadastro(cn, "MECAF 423", Chr(27) + "W1", Chr(27) + "W0", Chr(27) + "w", Chr(27) + "i", "C:\Ms\SelleRioNet\imagens\Impressoras\MecafIM423.jpg", "")
            impressoraCadastro(cn, "ELGIN THEA", Chr(27) + "! ", Chr(27) + "!" + Chr(1), "", "", "C:\Ms\SelleRioNet\imagens\Impressoras\thea.jpg", "")

            impressoraAllCadastro = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Inserts the model's codes, then stores its image only when a path is given. Success depends
    ''' on the code insert alone, since the image result is ignored.
    ''' </summary>
    Private Function impressoraCadastro(ByVal cn As String, ByVal Modelo As String, ByVal Expandido As String, ByVal Normal As String, ByVal CorteParcial As String, ByVal CorteTotal As String, ByVal Foto As String, ByVal Logotipo As String) As Boolean
        impressoraCadastro = False

        Try

            ' Cut codes are handed on as total then partial, matching ImpressoraCodigo's parameter
            ' order, so each lands in its own column.
            If Not ImpressoraCodigo(cn, Modelo, Expandido, Normal, CorteTotal, CorteParcial, Logotipo) Then
                Exit Function
            End If

            If Foto <> "" Then
                impressoraFoto(cn, Foto, Modelo)
            End If

            impressoraCadastro = True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Deletes any row for the model and then inserts one, so registering a model again replaces
    ''' its codes instead of duplicating them.
    ''' </summary>
    Public Function ImpressoraCodigo(ByVal cn As String, ByVal Modelo As String, ByVal Expandido As String, ByVal Normal As String, ByVal CorteTotal As String, ByVal CorteParcial As String, ByVal Logotipo As String) As Boolean
        ImpressoraCodigo = False

        Try
            ' Apostrophes are doubled so the name stays inside its SQL string literal.
            If Not ComCls.QueryExecuteBD(cn, "DELETE FROM ImpressorasCodigos WHERE [Modelo Impressora] = '" & Replace(Modelo, "'", "''") & "'", False) Then
                ImpressoraCodigo = False
                Exit Function
            End If

            ' Each code string is stored exactly as passed, escape and control characters
            ' included, with apostrophes doubled.
            If Not ComCls.QueryExecuteBD(cn, "INSERT INTO [ImpressorasCodigos] ([Modelo Impressora],Expandido,Normal,[Corte Total],[Corte Parcial],[Logotipo]) Values (" & "'" & Replace(Modelo, "'", "''") & "','" & Replace(Expandido, "'", "''") & "','" & Replace(Normal, "'", "''") & "','" & Replace(CorteTotal, "'", "''") & "','" & Replace(CorteParcial, "'", "''") & "','" & Replace(Logotipo, "'", "''") & "')", False) Then
                ImpressoraCodigo = False
                Exit Function
            End If

            ImpressoraCodigo = True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Loads the whole image file and writes it into Foto on every row of the given model through a
    ''' parameterized UPDATE. A missing or unreadable file raises in the FileStream constructor and
    ''' returns False.
    ''' </summary>
    Public Function impressoraFoto(ByVal Conexao As String, ByVal CaminhoImagem As String, ByVal ModeloImpressora As String) As Boolean
        impressoraFoto = False

        Try
            Dim nArquivo As System.IO.FileStream = New System.IO.FileStream(CaminhoImagem, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim lector As System.IO.StreamReader = New System.IO.StreamReader(nArquivo)
            Dim conn As SqlConnection = New SqlConnection(Conexao)
            Dim cmm As SqlCommand = New SqlCommand("Update ImpressorasCodigos set Foto=@Foto Where [Modelo Impressora]=@Modelo", conn)
            Dim ImageData() As Byte
            ' An upper bound of Length - 1 gives exactly Length bytes; an empty file gives a
            ' zero-element array.
            ReDim ImageData(nArquivo.Length - 1)

            nArquivo.Read(ImageData, 0, nArquivo.Length)

            cmm.Parameters.Add("@Modelo", SqlDbType.VarChar, 255).Value = ModeloImpressora
            ' The Binary parameter is sized to the file length, so the whole image is sent.
            cmm.Parameters.Add("@Foto", SqlDbType.Binary, nArquivo.Length).Value = ImageData
            ' Closing the StreamReader also closes nArquivo, after the bytes are copied and before
            ' the database call.
            lector.Close()

            cmm.Connection.Open()
            cmm.ExecuteNonQuery()
            cmm.Connection.Close()

            impressoraFoto = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

End Class
