' Module-level connection settings and helpers for a local SQL Server database. At load time it
' builds configuration values and connection strings, which the functions below read.
' inicioConexao tests a connection and, on a local failure, restores the data files and calls
' baseAtach. linkedServer registers a linked server through executeQuery, and executeQuery records
' every command and error through logbd. The module also shrinks and detaches database files, zips
' a file, opens a firewall port and runs an external date-format tool, mostly showing errors in a
' message box and returning False.
Option Explicit On
Imports System.Globalization

Module Modulo

    ''' <summary>
    ''' Declared first because every field initializer below calls ComCls, and module fields are
    ''' initialized in declaration order.
    ''' </summary>
    Public ComCls As New ClassesSelleRioNet.ClasseFuncoesGerais
    Public zipConfig As String = "ZIP_PASSWORD_PLACEHOLDER"

    'Variaveis Classe ini
    Public sourceConfig As String = ComCls.ConsultaNomePC()
    ''' <summary>
    ''' The "Rede Local" lookup runs first, and its result becomes the third argument of the "Rede
    ''' MDB" lookup; the next two lines repeat this pattern with their own literal third arguments.
    ''' </summary>
    Public baseConfig As String = ComCls.ReadConfig("Rede MDB", "Banco", ComCls.ReadConfig("Rede Local", "Banco", "SELLERIONET", ComCls.arqConfig), ComCls.arqConfig)
    Public userConfig As String = ComCls.ReadConfig("Rede MDB", "Usuario", ComCls.ReadConfig("Rede Local", "Usuario", "sa", ComCls.arqConfig), ComCls.arqConfig)
    Public passConfig As String = ComCls.ReadConfig("Rede MDB", "Senha", ComCls.ReadConfig("Rede Local", "Senha", "SELLERIONET", ComCls.arqConfig), ComCls.arqConfig)
    ''' <summary>
    ''' The server-side "S" values pass the local values computed above as their third argument, so
    ''' they must stay below those fields.
    ''' </summary>
    Public sourceConfigS As String = ComCls.ReadConfig("Rede", "Servidor", sourceConfig, ComCls.arqConfig)
    Public baseConfigS As String = ComCls.ReadConfig("Rede", "Banco", baseConfig, ComCls.arqConfig)
    Public userConfigS As String = ComCls.ReadConfig("Rede", "Usuario", userConfig, ComCls.arqConfig)
    Public passConfigS As String = ComCls.ReadConfig("Rede", "Senha", passConfig, ComCls.arqConfig)

    'Carregando conexoes
    Public bancoConfig As String = baseConfig
    ''' <summary>
    ''' Used by executeQuery only when bdOrigem is True, against a fixed database name on the local
    ''' instance; Pooling=false means closing a connection drops it outright.
    ''' </summary>
    Public ogConexao As String = "data source=(local);DataBase=SELLERIONET ORIGINAL;UID=" & userConfig & _
        "; pwd=" & passConfig & ";Pooling=false;"
    ''' <summary>
    ''' Default target of executeQuery: the configured database on the local instance, with the same
    ''' credentials.
    ''' </summary>
    Public lcConexao As String = "data source=(local);DataBase=" & baseConfig & ";UID=" & userConfig & _
        "; pwd=" & passConfig & ";Pooling=false"

    Public lojaConfig As String = ComCls.ReadConfig("Dados do Cliente", "Loja", "1", ComCls.arqConfig)

    ''' <summary>
    ''' Runs DBCC SHRINKFILE with TRUNCATEONLY on file id indice, turns the fifth column of the
    ''' first result row from 8 KB pages into megabytes, then shrinks the file again to that target.
    ''' Returns False after showing the message on any exception.
    ''' </summary>
    Public Function baseCompact(ByVal strCon As String, ByVal indice As Integer, ByVal Tamanho As Integer) As Boolean
        baseCompact = False
        Try
            Dim Conexao As New SqlClient.SqlConnection(strCon)
            Dim Comando As New SqlClient.SqlCommand("DBCC shrinkfile(" & indice & ",truncateonly)   ", Conexao)
            Comando.CommandTimeout = 0
            Dim rd As SqlClient.SqlDataReader
            Conexao.Open()
            rd = Comando.ExecuteReader
            If rd.Read Then
                Tamanho = rd.Item(4)
                ' Worked example: 2500 pages gives 2500*8/1000 = 20, Int gives 20, plus one is 21
                ' MB. A zero count leaves the target at 0.
                If Tamanho <> 0 Then Tamanho = Int(Tamanho * 8 / 1000) + 1
            End If
            rd.Close()
            Conexao.Close()
            ' The second shrink opens a fresh connection after the reader and the first connection
            ' are closed.
            Dim Conexao2 As New SqlClient.SqlConnection(strCon)
            Conexao2.Open()
            Dim Comando2 As New SqlClient.SqlCommand("DBCC SHRINKfile (" & indice & "," & Tamanho & ") ", Conexao2)
            Comando2.CommandTimeout = 0
            Comando2.ExecuteNonQuery()
            Conexao2.Close()
            Return True
        Catch Exp As Exception
            MsgBox(Exp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Runs the given command against master using the local credentials and returns True only if
    ''' it completes. Errors whose upper-cased message contains "EXIST" are not shown, but the
    ''' function still returns False.
    ''' </summary>
    Public Function baseAtach(ByVal ComandoAtachar As String) As Boolean
        baseAtach = False
        Dim cnHelper As SqlClient.SqlConnection
        Try

            ' ** conexao Servidor
            cnHelper = New SqlClient.SqlConnection("data source=(local);Database=master; UID=" & userConfig & "; pwd=" & passConfig & ";")

            'Cria uma instância do comando
            Dim cmdHelper As New SqlClient.SqlCommand(ComandoAtachar, cnHelper)
            cmdHelper.CommandTimeout = 0

            ' cmdHelper.Connection is the same cnHelper object created above.
            cmdHelper.Connection.Open()
            cmdHelper.ExecuteNonQuery()
            cmdHelper.Dispose()
            cnHelper.Dispose()
            cnHelper.Close()
            Return True
        Catch Exp As Exception
            cnHelper.Close()
            If InStr(UCase(Exp.Message), "EXIST") = 0 Then
                MsgBox(Exp.Message)
            End If
        End Try
    End Function

    Public Function baseDetach(ByVal bd As String) As Boolean
        baseDetach = False
        Dim cnHelper As SqlClient.SqlConnection
        Dim cmdHelper As SqlClient.SqlCommand
        Try

            ' ** conexao Servidor
            cnHelper = New SqlClient.SqlConnection("data source=(local);Database=master; UID=" & userConfig & "; pwd=" & passConfig & ";")

            'Cria uma instância do comando
            Dim ComandoDropar As String = "sp_detach_db @dbname,'TRUE'"
            cmdHelper = New SqlClient.SqlCommand(ComandoDropar, cnHelper)
            cmdHelper.Parameters.AddWithValue("@dbname", bd)
            cmdHelper.CommandTimeout = 0

            cmdHelper.Connection.Open()
            cmdHelper.ExecuteNonQuery()
            cmdHelper.Dispose()
            cnHelper.Dispose()
            cnHelper.Close()
            Return True
        Catch Exp As Exception
            cmdHelper.Dispose()
            cnHelper.Dispose()
            cnHelper.Close()
            If InStr(UCase(Exp.Message), "EXIST") = 0 Then
                MsgBox(Exp.Message)
            End If
        End Try
    End Function


    ''' <summary>
    ''' Opens and closes a connection only to test it. On a remote failure it shows the error and
    ''' End terminates the application. On a local failure it restores and attaches the data files,
    ''' and it still returns False even when the attach succeeds.
    ''' </summary>
    Public Function inicioConexao(ByVal lConexao As String, ByVal sRemoto As Boolean) As Boolean
        inicioConexao = False
        Try
            Dim cnHelper As New SqlClient.SqlConnection(lConexao)
            cnHelper.Open()
            cnHelper.Close()
            Return True
        Catch Exp As Exception
            If sRemoto Then
                MsgBox(Exp.Message, MsgBoxStyle.Critical, "bd.net")
                End
            Else
                ' Only the MDF is checked; if it exists, the log file is not copied either.
                If Not System.IO.File.Exists("C:\Ms\SelleRioNet\Dados\SELLERIONET.MDF") Then
                    FileCopy("C:\Ms\SelleRioNet\Dados\Original\SELLERIONET.MDF", "C:\Ms\SelleRioNet\Dados\SELLERIONET.MDF")
                    FileCopy("C:\Ms\SelleRioNet\Dados\Original\SELLERIONET_log.LDF", "C:\Ms\SelleRioNet\Dados\SELLERIONET_log.LDF")
                End If

                ' Single quotes in the database name are doubled so that the name stays one T-SQL
                ' literal. If the attach fails, the application ends.
                If Not baseAtach("EXEC sp_attach_db '" & Replace(baseConfig, "'", "''") & "','C:\Ms\SelleRioNet\Dados\SELLERIONET.MDF','C:\Ms\SelleRioNet\Dados\SELLERIONET_log.LDF'") Then
                    MsgBox("Não foi possível anexar o banco de dados, reinicie o Windows e tente novamente!", MsgBoxStyle.Exclamation, "bd.net")
                    End
                End If

            End If
        End Try
    End Function

    ''' <summary>
    ''' Controle is late-bound, so member names are resolved at run time. Any existing archive is
    ''' deleted first, and a missing source file still returns True with no archive. Paths are
    ''' joined by plain concatenation, so the folder arguments need a trailing separator.
    ''' </summary>
    Public Function ZipaArquivo(ByVal Controle As Object, ByVal CaminhoZIP As String, ByVal NomeArquivoZip As String, ByVal Caminho As String, ByVal NomeArquivo As String, ByVal Senha As String) As Boolean
        ZipaArquivo = False
        Try
            If System.IO.File.Exists(CaminhoZIP & NomeArquivoZip) Then System.IO.File.Delete(CaminhoZIP & NomeArquivoZip)
            If System.IO.File.Exists(Caminho & NomeArquivo) Then
                Controle.Password = Senha
                Controle.CreateZip(CaminhoZIP & NomeArquivoZip, "")
                Controle.PreservePaths = False
                Controle.BasePath = ""
                Controle.AddFile(Caminho & NomeArquivo, "")
                Controle.Close()
            End If
            Return True
        Catch Exp As Exception
            MsgBox(Exp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Uses the Windows Firewall COM objects to add a globally open port, named NomePorta, to the
    ''' current profile's policy.
    ''' </summary>
    Public Function allowPort(ByVal NomePorta As String, ByVal Porta As String) As Boolean
        allowPort = False
        Try

            ' Release port
            Dim openPorts As Object
            Dim fw As Object = CreateObject("HNetCfg.FwMgr")
            Dim profile As Object = fw.LocalPolicy.CurrentProfile
            Dim port As Object
            port = CreateObject("HNetCfg.FwOpenPort")
            port.Port = Porta
            port.Name = NomePorta
            port.Enabled = True
            openPorts = profile.GloballyOpenPorts
            openPorts.Add(port)
            Return True
        Catch Exp As Exception
            MsgBox(Exp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True without doing anything when the tool is absent.
    ''' </summary>
    Public Function setWindowsDate(ByVal Objeto As Object) As Boolean
        setWindowsDate = False
        Try
            If System.IO.File.Exists("C:\Ms\SelleRioNet\ConfigDataWindowsBDNet.exe") Then
                Objeto.Text = "Ajustando formato de data do Windows..."
                ' Pumps pending messages so the new label text is painted before WaitForExit
                ' blocks the UI thread.
                frmEvent()
                Dim p As New System.Diagnostics.Process
                p.StartInfo.FileName = "C:\Ms\SelleRioNet\ConfigDataWindowsBDNet.exe"
                p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                p.Start()
                p.WaitForExit()
                p.Close()
            End If
            Return True
        Catch Exp As Exception
            MsgBox(Exp.Message)
        End Try
    End Function
    Public Function fncFormatDate(ByVal strDateTimeFormat As String) As String
        Try

            Dim dtFormatInfo As New System.Globalization.DateTimeFormatInfo
            dtFormatInfo.DateSeparator = "-"
            dtFormatInfo.ShortDatePattern = "dd/MM/yyyy"

        Catch ex As Exception

            fncFormatDate = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Processes queued window messages so the UI can repaint during long synchronous work.
    ''' </summary>
    Public Sub frmEvent()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Lists linked servers over StringConexao and returns True on a case-insensitive match of the
    ''' first column. Otherwise it adds the server and a login mapping through executeQuery, which
    ''' uses lcConexao rather than StringConexao. Any exception ends the application.
    ''' </summary>
    Public Function linkedServer(ByVal sName As String, ByVal StringConexao As String) As Boolean

        linkedServer = False
        Dim Conexao As SqlClient.SqlConnection
        Try
            Conexao = New SqlClient.SqlConnection(StringConexao)
            Dim cmd As New SqlClient.SqlCommand("sp_linkedservers", Conexao)
            Dim dr As SqlClient.SqlDataReader
            Dim scmd As String
            Conexao.Open()
            dr = cmd.ExecuteReader
            Do While dr.Read
                If LCase(dr.Item(0)) = LCase(sName) Then
                    Return True
                End If
            Loop
            scmd = "Execute sp_addlinkedserver '" & Replace(sName, "'", "''") & "'"
            If executeQuery(scmd) = False Then
                Return False
            End If
            ' The 'false' and NULL arguments map all local logins to the server-side user and
            ' password, which are quote-escaped like the server name.
            scmd = "sp_addlinkedsrvlogin '" & Replace(sName, "'", "''") & "', 'false', NULL, '" & Replace(userConfigS, "'", "''") & "','" & Replace(passConfigS, "'", "''") & "'"
            If executeQuery(scmd) = False Then
                Return False
            End If
            Return True
        Catch Exp As Exception
            MsgBox(Exp.Message, MsgBoxStyle.Critical, "bd.net")
            End
        Finally
            Conexao.Close()
        End Try

    End Function

    ''' <summary>
    ''' Logs the command, then runs it on lcConexao, or on ogConexao when bdOrigem is True, with no
    ''' timeout. Errors go only to the error log and produce False, never a message box.
    ''' </summary>
    Public Function executeQuery(ByVal QueryCmd As String, Optional ByVal bdOrigem As Boolean = False) As Boolean
        executeQuery = False
        Dim Conexao As SqlClient.SqlConnection
        Dim Comando As SqlClient.SqlCommand
        Try

            'log dos comandos enviados
            If Len(passConfigS) > 0 Then
                logbd(Replace(QueryCmd, passConfigS, "****"))
            Else
                logbd(QueryCmd)
            End If
            Dim Strcon As String
            If bdOrigem = False Then
                Strcon = lcConexao
            Else
                Strcon = ogConexao
            End If
            Conexao = New SqlClient.SqlConnection(Strcon)
            Comando = New SqlClient.SqlCommand(QueryCmd, Conexao)
            Comando.CommandTimeout = 0
            Conexao.Open()
            Comando.ExecuteNonQuery()
            Return True
        Catch Exp As Exception
            logbd(Exp.Message, True)
        Finally
            Comando.Dispose()
            Conexao.Dispose()
            Conexao.Close()
        End Try
    End Function

    ''' <summary>
    ''' Writes to the error file when erro is True and to the command file otherwise; every
    ''' exception is swallowed so that logging never throws to the caller.
    ''' </summary>
    Public Sub logbd(ByVal msg As String, Optional ByVal erro As Boolean = False)
        Try
            If erro = True Then
                ComCls.WriteFileIO("C:\Ms\Sellerionet\errobdnet.txt", msg, True)
            Else
                ComCls.WriteFileIO("C:\Ms\Sellerionet\Comando.txt", msg, True)
            End If
        Catch exp As Exception
        End Try
    End Sub
End Module
