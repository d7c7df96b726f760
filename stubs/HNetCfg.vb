' Stand-in for the Windows firewall's COM objects HNetCfg.FwMgr and HNetCfg.FwOpenPort (there is no COM
' or Windows firewall here): CreateObject finds these classes by their ProgId; the ports that are
' opened are kept in the current profile's list.

Imports System.Runtime.InteropServices

Namespace HNetCfg
    <ProgId("HNetCfg.FwMgr")>
    Public Class FwMgr
        Public ReadOnly Property LocalPolicy As New FwPolicy
    End Class

    Public Class FwPolicy
        Public ReadOnly Property CurrentProfile As New FwProfile
    End Class

    Public Class FwProfile
        ''' <summary>The ports opened in this process, shared by every profile object.</summary>
        Public Shared ReadOnly OpenPorts As New List(Of FwOpenPort)

        Public ReadOnly Property GloballyOpenPorts As List(Of FwOpenPort)
            Get
                Return OpenPorts
            End Get
        End Property
    End Class

    <ProgId("HNetCfg.FwOpenPort")>
    Public Class FwOpenPort
        Public Property Port As Integer
        Public Property Name As String
        Public Property Enabled As Boolean
    End Class
End Namespace
