' Starts the SQL Server stand-in in a test's working folder and makes the reference and production
' databases there through SqlClient, as the store's installation would have them.

Public Module Databases
    Public ReadOnly ServerDll As String = Path.Combine(Root, "stubs", "SqlServer", "bin", "Debug", "net10.0", "SqlServer.dll")
    Public ReadOnly MainServer As String = Environment.MachineName
    Public Const ImagesFolder As String = "C:\Ms\SelleRioNet\imagens\Impressoras\"
    Public ReadOnly PrinterImages As String() = {"EpsonTM200", "CBM270", "MecafIM402", "EpsonTM88", "Bematech", "bematech200th", "bematech4000th", "ElginWind", "Daruma300", "Daruma600", "MecafMatricial", "MecafIM423", "thea"}

    ''' <summary>Starts the stand-in with the given servers (address:port[=name]) and waits until each answers.</summary>
    Public Function StartServer(ByVal folder As String, ParamArray servers As String()) As Process
        Dim info As New ProcessStartInfo("dotnet", """" & ServerDll & """ " & String.Join(" ", servers)) With {.WorkingDirectory = folder, .UseShellExecute = False, .RedirectStandardOutput = True}
        Dim server As Process = Process.Start(info)
        For Each address As String In If(servers.Length = 0, {"127.0.0.1:1433"}, servers)
            Dim parts As String() = address.Split("="c)(0).Split(":"c)
            Dim limit As DateTime = DateTime.Now.AddSeconds(30)
            Do
                Try
                    Using client As New Net.Sockets.TcpClient(parts(0), CInt(parts(1)))
                    End Using
                    Exit Do
                Catch ex As Net.Sockets.SocketException
                    If DateTime.Now > limit Then Throw
                    Threading.Thread.Sleep(200)
                End Try
            Loop
        Next
        Return server
    End Function

    ''' <summary>A working folder with its config file and the stand-in running there until disposed.</summary>
    Public Class StoreRun
        Implements IDisposable
        Public ReadOnly Folder As String
        Private ReadOnly server As Process

        Public Sub New(ByVal config As String, ParamArray servers As String())
            Folder = NewFolder(config)
            server = StartServer(Folder, servers)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            server.Kill()
            server.WaitForExit()
            server.Dispose()
        End Sub
    End Class

    Public Function Connection(ByVal database As String, Optional ByVal server As String = "(local)") As String
        Return "data source=" & server & ";Database=" & database & ";UID=sa;pwd=sa;Pooling=false"
    End Function

    ''' <summary>Runs a script's batches (split at GO lines).</summary>
    Public Sub Execute(ByVal connectionText As String, ByVal script As String)
        Using cn As New SqlConnection(connectionText)
            cn.Open()
            For Each batch As String In Text.RegularExpressions.Regex.Split(script, "^GO\s*$", Text.RegularExpressions.RegexOptions.Multiline)
                If batch.Trim() <> "" Then
                    Using cmd As New SqlCommand(batch, cn)
                        cmd.ExecuteNonQuery()
                    End Using
                End If
            Next
        End Using
    End Sub

    Public Function Query(ByVal connectionText As String, ByVal sql As String) As DataTable
        Dim table As New DataTable
        Using adapter As New SqlDataAdapter(sql, connectionText)
            adapter.Fill(table)
        End Using
        Return table
    End Function

    Public Function Scalar(ByVal connectionText As String, ByVal sql As String) As Object
        Dim table As DataTable = Query(connectionText, sql)
        Return If(table.Rows.Count = 0, Nothing, table.Rows(0)(0))
    End Function

    Public Function Script(ByVal name As String) As String
        Return File.ReadAllText(Path.Combine(Root, "tests", "data", name))
    End Function

    ''' <summary>Makes a database on its own files and fills it with the scripts.</summary>
    Public Sub MakeDatabase(ByVal name As String, ByVal dataFile As String, ByVal logFile As String, ByVal server As String, ParamArray scripts As String())
        Execute(Connection("master", server), "CREATE DATABASE [" & name & "] ON (NAME = N'" & name & "', FILENAME = N'" & dataFile & "') LOG ON (NAME = N'" & name & "_log', FILENAME = N'" & logFile & "')")
        For Each name2 As String In scripts
            Execute(Connection(name, server), Script(name2))
        Next
    End Sub

    ''' <summary>The reference, optionally the production database, the printer photos and the marker files.</summary>
    Public Sub PrepareStore(ByVal folder As String, ByVal withProduction As Boolean)
        MakeDatabase("SELLERIONET ORIGINAL", "C:\Ms\SelleRioNet\Dados\Original\SELLERIONET.MDF", "C:\Ms\SelleRioNet\Dados\Original\SELLERIONET_log.LDF", "(local)", "common.sql", "reference.sql")
        If withProduction Then MakeDatabase("LOJA", "C:\Ms\SelleRioNet\Dados\SELLERIONET.MDF", "C:\Ms\SelleRioNet\Dados\SELLERIONET_log.LDF", "(local)", "common.sql", "production.sql")
        For i As Integer = 0 To PrinterImages.Length - 1
            File.WriteAllBytes(InFolder(folder, ImagesFolder & PrinterImages(i) & ".jpg"), New Byte() {255, 216, CByte(i), 0, 1, 2})
        Next
        File.WriteAllText(InFolder(folder, "C:\Ms\SelleRioNet\novainstalacao.txt"), "")
    End Sub

    ''' <summary>Runs the program until it ends by itself, pressing the key in every message box it shows;
    ''' gives the count of boxes by title (SelleRioNet: questions, bd.net: stops, AjustaBD: errors).</summary>
    Public Function RunProgram(ByVal folder As String, ByVal boxKey As String, ByVal seconds As Integer) As Dictionary(Of String, Integer)
        Dim boxes As New Dictionary(Of String, Integer) From {{"SelleRioNet", 0}, {"bd.net", 0}, {"AjustaBD", 0}}
        Dim seen As New HashSet(Of String)
        Using program As Process = StartProgram(folder)
            Dim limit As DateTime = DateTime.Now.AddSeconds(seconds)
            While Not program.WaitForExit(500)
                For Each title As String In {"SelleRioNet", "bd.net", "AjustaBD"}
                    Dim window As String = Run("xdotool", "search --name """ & title & """").Trim().Split(ControlChars.Lf)(0)
                    If window <> "" Then
                        Threading.Thread.Sleep(300)
                        Run("xdotool", "key --window " & window & " " & boxKey)
                        ' A box that stays open after a lost key press is pressed again, not counted again.
                        If seen.Add(window) Then boxes(title) += 1
                    End If
                Next
                If DateTime.Now > limit Then
                    program.Kill()
                    Throw New TimeoutException("AjustaBD did not end by itself")
                End If
            End While
        End Using
        Return boxes
    End Function
End Module
