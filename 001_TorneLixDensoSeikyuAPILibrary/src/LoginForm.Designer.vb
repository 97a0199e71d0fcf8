<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポートネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.labUrl_ = New System.Windows.Forms.Label()
        Me.labUserID_ = New System.Windows.Forms.Label()
        Me.labPass_ = New System.Windows.Forms.Label()
        Me.lblUrl = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUserId = New System.Windows.Forms.TextBox()
        Me.cmdLogin = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Location = New System.Drawing.Point(16, 44)
        Me.lblMessage.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(392, 15)
        Me.lblMessage.TabIndex = 21
        Me.lblMessage.Text = "ユーザIDとパスワードを入力して、【ログイン】ボタンを押してください。"
        '
        'labUrl_
        '
        Me.labUrl_.AutoSize = True
        Me.labUrl_.Location = New System.Drawing.Point(16, 14)
        Me.labUrl_.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labUrl_.Name = "labUrl_"
        Me.labUrl_.Size = New System.Drawing.Size(34, 15)
        Me.labUrl_.TabIndex = 20
        Me.labUrl_.Text = "URL"
        '
        'labUserID_
        '
        Me.labUserID_.AutoSize = True
        Me.labUserID_.Location = New System.Drawing.Point(60, 81)
        Me.labUserID_.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labUserID_.Name = "labUserID_"
        Me.labUserID_.Size = New System.Drawing.Size(57, 15)
        Me.labUserID_.TabIndex = 24
        Me.labUserID_.Text = "ユーザID"
        '
        'labPass_
        '
        Me.labPass_.AutoSize = True
        Me.labPass_.Location = New System.Drawing.Point(60, 140)
        Me.labPass_.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labPass_.Name = "labPass_"
        Me.labPass_.Size = New System.Drawing.Size(64, 15)
        Me.labPass_.TabIndex = 25
        Me.labPass_.Text = "パスワード"
        '
        'lblUrl
        '
        Me.lblUrl.AutoSize = True
        Me.lblUrl.Location = New System.Drawing.Point(60, 14)
        Me.lblUrl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUrl.Name = "lblUrl"
        Me.lblUrl.Size = New System.Drawing.Size(487, 15)
        Me.lblUrl.TabIndex = 23
        Me.lblUrl.Text = "■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(63, 159)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtPassword.MaxLength = 32
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtPassword.Size = New System.Drawing.Size(477, 22)
        Me.txtPassword.TabIndex = 27
        '
        'txtUserId
        '
        Me.txtUserId.Location = New System.Drawing.Point(63, 100)
        Me.txtUserId.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtUserId.MaxLength = 16
        Me.txtUserId.Name = "txtUserId"
        Me.txtUserId.Size = New System.Drawing.Size(477, 22)
        Me.txtUserId.TabIndex = 26
        '
        'cmdLogin
        '
        Me.cmdLogin.Location = New System.Drawing.Point(441, 190)
        Me.cmdLogin.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdLogin.Name = "cmdLogin"
        Me.cmdLogin.Size = New System.Drawing.Size(100, 29)
        Me.cmdLogin.TabIndex = 29
        Me.cmdLogin.Text = "ログイン"
        Me.cmdLogin.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(63, 190)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 29)
        Me.cmdCancel.TabIndex = 28
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'LoginForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(585, 228)
        Me.Controls.Add(Me.cmdLogin)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtUserId)
        Me.Controls.Add(Me.labUserID_)
        Me.Controls.Add(Me.labPass_)
        Me.Controls.Add(Me.lblUrl)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.labUrl_)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximumSize = New System.Drawing.Size(603, 268)
        Me.MinimumSize = New System.Drawing.Size(603, 268)
        Me.Name = "LoginForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "電子請求受付システム"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblMessage As System.Windows.Forms.Label
    Private WithEvents labUrl_ As System.Windows.Forms.Label
    Private WithEvents labUserID_ As System.Windows.Forms.Label
    Private WithEvents labPass_ As System.Windows.Forms.Label
    Private WithEvents lblUrl As System.Windows.Forms.Label
    Private WithEvents txtPassword As System.Windows.Forms.TextBox
    Private WithEvents txtUserId As System.Windows.Forms.TextBox
    Private WithEvents cmdLogin As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
End Class
