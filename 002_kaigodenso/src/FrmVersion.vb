''' <summary>
''' The version dialog opened from ヘルプ > バージョン情報: the product name and version.
''' </summary>
Public Class FrmVersion
    Private Sub FrmVersion_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblProductName.Text = Application.ProductName
        lblVersion.Text = "バージョン " & Application.ProductVersion
    End Sub
End Class
