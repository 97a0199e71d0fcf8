Imports System.IO

Public Class DirManager
    ''' <summary>Deletes a folder with all it holds; a missing folder is left alone.</summary>
    Public Shared Sub DeleteDirectory(dirPath As String)
        If Directory.Exists(dirPath) Then
            Directory.Delete(dirPath, True)
        End If
    End Sub
End Class
