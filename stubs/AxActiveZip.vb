' Stand-in for the ActiveZip ActiveX control (there is no COM here): a plain control that writes a
' password-protected zip through SharpZipLib, with the members Modulo.ZipaArquivo calls late-bound.

Imports ICSharpCode.SharpZipLib.Zip

Namespace AxACTIVEZIPLib
    Public Class AxActiveZip
        Inherits Control
        Implements ComponentModel.ISupportInitialize

        Private zip As ZipOutputStream

        Public Property OcxState As AxHost.State
        Public Property ContainingControl As ContainerControl
        Public Property Password As String = ""
        ''' <summary>False stores each file under its name alone; True keeps its path below BasePath.</summary>
        Public Property PreservePaths As Boolean = True
        Public Property BasePath As String = ""

        ''' <summary>ActiveZip shows nothing on a running form.</summary>
        Public Sub New()
            Visible = False
        End Sub

        Public Sub CreateZip(ByVal zipPath As String, ByVal comment As String)
            zip = New ZipOutputStream(System.IO.File.Create(zipPath))
            If Password <> "" Then zip.Password = Password
            zip.SetComment(comment)
        End Sub

        Public Sub AddFile(ByVal filePath As String, ByVal pathInZip As String)
            ' The program passes Windows paths: the name alone is the part after the last "\" or "/".
            Dim name As String = filePath.Substring(filePath.LastIndexOfAny({"\"c, "/"c}) + 1)
            If PreservePaths Then
                name = filePath
                If BasePath <> "" AndAlso filePath.StartsWith(BasePath, StringComparison.OrdinalIgnoreCase) Then name = filePath.Substring(BasePath.Length)
                name = name.TrimStart("/"c, "\"c)
            End If
            If pathInZip <> "" Then name = pathInZip.TrimEnd("/"c, "\"c) & "/" & name
            zip.PutNextEntry(New ZipEntry(ZipEntry.CleanName(name)) With {.DateTime = System.IO.File.GetLastWriteTime(filePath)})
            Using source As FileStream = System.IO.File.OpenRead(filePath)
                source.CopyTo(zip)
            End Using
            zip.CloseEntry()
        End Sub

        Public Sub Close()
            If zip IsNot Nothing Then zip.Close()
            zip = Nothing
        End Sub

        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
