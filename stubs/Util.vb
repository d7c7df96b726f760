' Stand-in for the maker's Util library (not to be had here): the single-instance lock file.

Namespace Util
    Public Class File
        Private Shared held As New List(Of FileStream)

        ''' <summary>Opens or creates the file and keeps it locked while this process runs; False when
        ''' another running copy holds it.</summary>
        Public Shared Function tranca(ByVal path As String) As Boolean
            Dim lockFile As FileStream = Nothing
            Try
                lockFile = New FileStream(path, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
                lockFile.Lock(0, 1)
                held.Add(lockFile)
                Return True
            Catch ex As IOException
                If lockFile IsNot Nothing Then lockFile.Dispose()
                Return False
            End Try
        End Function
    End Class
End Namespace
