''' <summary>
''' Logs an exception and shows it to the user.
''' </summary>
Public Module ErrDialog
    Public Sub ErrorDialogOpen(ex As Exception, msg As String)
        MyLogger.Info("[ErrorDialogOpen] " & msg & " " & ex.ToString)
        Dim text As String = If(String.IsNullOrEmpty(msg), ex.Message, msg & vbCrLf & ex.Message)
        MessageBox.Show(text, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
End Module
