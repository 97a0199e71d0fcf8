' A modal three-way prompt: each button stores "1", "2" or "3" in PrintSetting and closes the
' form. The closing handler then maps that code to DialogResult OK, Yes or Retry, so the caller
' reads the choice from ShowDialog.
Imports System.Windows.Forms
Public Class FrmPrint
    Private Property PrintSetting As String = String.Empty


    Private Sub FrmPrint_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The integer 7 is stored as the string "7", which matches no branch in FormClosing.
        Me.PrintSetting = 7
    End Sub

    Private Sub btn1_Click(sender As Object, e As EventArgs) Handles btn1.Click
        Me.PrintSetting = "1"
        Me.Close()
    End Sub

    Private Sub btn2_Click(sender As Object, e As EventArgs) Handles btn2.Click
        Me.PrintSetting = "2"
        Me.Close()
    End Sub

    Private Sub btn3_Click(sender As Object, e As EventArgs) Handles btn3.Click
        Me.PrintSetting = "3"
        Me.Close()
    End Sub

    ''' <summary>
    ''' A code outside "1" to "3", such as after closing without a button, leaves DialogResult as
    ''' already set.
    ''' </summary>
    Private Sub FrmPrint_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.PrintSetting = "1" Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ElseIf Me.PrintSetting = "2" Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        ElseIf Me.PrintSetting = "3" Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Retry
        End If
    End Sub
End Class
