' Runs AjustaBD.exe (and the SQL Server stand-in) the way a user would: in a working folder of its
' own, under the X display the tests run in, and answers its message boxes with xdotool.

Public Module Harness
    Public ReadOnly Root As String = FindRoot()
    Public ReadOnly ProgramExe As String = Path.Combine(Root, "src", "bin", "Debug", "net48", "AjustaBD.exe")

    Private Function FindRoot() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(folder, "README.md"))
            folder = Path.GetDirectoryName(folder.TrimEnd("/"c))
        End While
        Return folder
    End Function

    ''' <summary>A new empty working folder holding the given config file text.</summary>
    Public Function NewFolder(ByVal config As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ajustabd-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "C:\Ms\SelleRioNet\SelleRioNet.ini"), config)
        Return folder
    End Function

    Public Function StartProgram(ByVal folder As String) As Process
        Dim info As New ProcessStartInfo("mono", """" & ProgramExe & """") With {.WorkingDirectory = folder, .UseShellExecute = False}
        Return Process.Start(info)
    End Function

    Public Function Run(ByVal file As String, ByVal arguments As String) As String
        Dim info As New ProcessStartInfo(file, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.StandardError.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>Waits up to the given seconds for a window whose title holds the text, other than
    ''' the windows listed in stale.</summary>
    Public Function WaitWindow(ByVal title As String, ByVal seconds As Integer, Optional ByVal stale As String = "") As String
        Dim limit As DateTime = DateTime.Now.AddSeconds(seconds)
        Do
            For Each found As String In Run("xdotool", "search --name """ & title & """").Split(ControlChars.Lf)
                If found.Trim() <> "" AndAlso Not stale.Split(ControlChars.Lf).Contains(found.Trim()) Then Return found.Trim()
            Next
            Threading.Thread.Sleep(250)
        Loop While DateTime.Now < limit
        Return ""
    End Function

    Public Function InFolder(ByVal folder As String, ByVal name As String) As String
        Return Path.Combine(folder, name)
    End Function
End Module
