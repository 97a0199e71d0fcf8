Imports System.IO
Imports Ionic.Zip

Public Class ZipManager
    ''' <summary>
    ''' Extracts a zip file into destDir, overwriting files already there. An entry pointing
    ''' outside destDir stops the extraction before anything is written, as in frmFukugou.
    ''' </summary>
    Public Shared Sub UnZip(zipPath As String, destDir As String)
        Using zip As ZipFile = ZipFile.Read(zipPath)
            Dim destDirFull As String = Path.GetFullPath(destDir).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            For Each entry As ZipEntry In zip
                If Not Path.GetFullPath(Path.Combine(destDir, entry.FileName)).StartsWith(destDirFull, StringComparison.OrdinalIgnoreCase) Then
                    Throw New IOException(String.Format("ZIP内のパスが解凍先フォルダの外を指しています:{0}", entry.FileName))
                End If
            Next
            zip.ExtractAll(destDir, ExtractExistingFileAction.OverwriteSilently)
        End Using
    End Sub
End Class
