Imports System.Reflection
Imports System.Windows.Forms

' Jobs 1 and 2: how the program starts.
Public Class StartTests
    ''' <summary>
    ''' With Timer=0 in the config, the form should wait for the user: begin button shown, timer
    ''' off, and no command file written.
    ''' </summary>
    <Fact>
    Public Sub ManualModeShowsTheBeginButtonAndStartsNothing()
        Dim folder As String = NewFolder("[Ajuste BD]" & vbLf & "Timer=0" & vbLf)
        ' The form looks for its files from the current directory, so it is pointed at the new
        ' folder before the form is built.
        Environment.CurrentDirectory = folder
        Using form As New AjustaBD.Frm_Ajusta_BD()
            form.Show()
            ' Pumps messages for three seconds so the form's load work and any timer ticks run
            ' before the checks.
            Dim limit As DateTime = DateTime.Now.AddSeconds(3)
            While DateTime.Now < limit
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            End While
            Dim button As Control = form.Controls.Find("btnBegin", True)(0)
            ' Timer1 is not public, so it is read through reflection.
            Dim timer As Timer = CType(form.GetType().GetProperty("Timer1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form), Timer)
            Assert.True(button.Visible)
            Assert.Equal("Começar", button.Text)
            Assert.False(timer.Enabled)
            Assert.False(File.Exists(InFolder(folder, "C:\Ms\Sellerionet\Comando.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub AllowPortOpensTheServerPortInTheFirewall()
        Assert.True(AjustaBD.Modulo.allowPort("MISTERCHEFSQL1", "1433"))
        ' The last open port in the profile is taken as the one just added.
        Dim port As HNetCfg.FwOpenPort = HNetCfg.FwProfile.OpenPorts.Last()
        Assert.Equal({"MISTERCHEFSQL1", "1433", "True"}, {port.Name, CStr(port.Port), CStr(port.Enabled)})
    End Sub

    <Fact>
    Public Sub ASecondCopyIsRefusedAndEnds()
        Dim folder As String = NewFolder("[Ajuste BD]" & vbLf & "Timer=0" & vbLf)
        ' An earlier test's form may still be listed: only this copy's own window shows that it holds the lock.
        Dim stale As String = Run("xdotool", "search --name ""Ajuste de banco""")
        Using first As Process = StartProgram(folder)
            Try
                Assert.NotEqual("", WaitWindow("Ajuste de banco", 30, stale))
                ' The second copy's box is answered and it ends by itself.
                Assert.Equal(1, RunProgram(folder, "Return", 30)("SelleRioNet"))
                ' The first copy must still be running after the second one is refused.
                Assert.False(first.HasExited)
            Finally
                ' Killed here so its window does not linger into later tests.
                If Not first.HasExited Then first.Kill()
            End Try
        End Using
    End Sub
End Class
