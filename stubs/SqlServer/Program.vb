' SQL Server stand-in (not Microsoft SQL Server): the server process. Each command-line argument
' "address:port[=name]" starts one server (default 127.0.0.1:1433 named after this computer) that
' answers TDS (TdsServer.vb) and runs the work on its SQLite engine (Engine*.vb).
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Gives each spec a listener and a foreground accept thread, and each accepted client its own
''' background thread, where SQL Server serves connections from pooled workers.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        Dim specs As New List(Of String)(args)
        If specs.Count = 0 Then specs.Add("127.0.0.1:1433")
        For Each spec In specs
            Dim name As String = Environment.MachineName
            Dim address As String = spec
            Dim eq = spec.IndexOf("="c)
            If eq >= 0 Then
                name = spec.Substring(eq + 1)
                address = spec.Substring(0, eq)
            End If
            Dim colon = address.LastIndexOf(":"c)
            Dim host = If(colon >= 0, address.Substring(0, colon), address)
            Dim port = If(colon >= 0, Integer.Parse(address.Substring(colon + 1)), 1433)
            address = host & ":" & port
            Dim instance As New SqlInstance(name, address)
            SyncLock SqlInstance.Instances
                If Not SqlInstance.Instances.Contains(instance) Then SqlInstance.Instances.Add(instance)
            End SyncLock
            Dim listener As New TcpListener(IPAddress.Parse(host), port)
            listener.Start()
            Console.WriteLine("SQL Server stand-in """ & name & """ listening on " & address)
            Dim t As New Thread(Sub() AcceptLoop(listener, instance))
            t.Start()
        Next
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Private Sub AcceptLoop(ByVal listener As TcpListener, ByVal instance As SqlInstance)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim conn As New TdsConnection(client, instance)
            Dim t As New Thread(AddressOf conn.Run)
            t.IsBackground = True
            t.Start()
        Loop
    End Sub
End Module
