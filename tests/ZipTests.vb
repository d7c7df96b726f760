Imports ICSharpCode.SharpZipLib.Zip

' Job 10: the closing reports are zipped with the password (Modulo.ZipaArquivo through axZip). The
' program's own folder listing can't meet its Windows path under Mono, so this drives ZipaArquivo
' with real folder paths.
Public Class ZipTests
    <Fact>
    Public Sub TheReportIsZippedUnderItsNameAndOpensWithThePasswordOnly()
        Dim folder As String = NewFolder("") & "/"
        File.WriteAllText(folder & "LJ01.txt", "fechamento do caixa")
        File.WriteAllText(folder & "LJ01.zip", "old zip")
        Using control As New AxACTIVEZIPLib.AxActiveZip()
            Assert.True(AjustaBD.Modulo.ZipaArquivo(control, folder, "LJ01.zip", folder, "LJ01.txt", AjustaBD.Modulo.zipConfig))
        End Using
        Using zip As New ZipFile(folder & "LJ01.zip")
            Dim entry As ZipEntry = zip.GetEntry("LJ01.txt")
            Assert.Equal(1L, zip.Count)
            Assert.True(entry.IsCrypted)
            Assert.ThrowsAny(Of Exception)(Function() New StreamReader(zip.GetInputStream(entry)).ReadToEnd())
            zip.Password = AjustaBD.Modulo.zipConfig
            Assert.Equal("fechamento do caixa", New StreamReader(zip.GetInputStream(entry)).ReadToEnd())
        End Using
    End Sub

    <Fact>
    Public Sub AMissingReportMakesNoZip()
        Dim folder As String = NewFolder("") & "/"
        Using control As New AxACTIVEZIPLib.AxActiveZip()
            Assert.True(AjustaBD.Modulo.ZipaArquivo(control, folder, "LJ02.zip", folder, "LJ02.txt", AjustaBD.Modulo.zipConfig))
        End Using
        Assert.False(File.Exists(folder & "LJ02.zip"))
    End Sub
End Class
