<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNWSetting
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNWSetting))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnReLoadProxySetting = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbProxySet = New System.Windows.Forms.ComboBox()
        Me.lblPasswd = New System.Windows.Forms.Label()
        Me.btnOpenProxyDir = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnProxyUserRegist = New System.Windows.Forms.Button()
        Me.txtProxyUserPass = New System.Windows.Forms.TextBox()
        Me.txtProxyUserID = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.btnReLoadProxySetting)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cmbProxySet)
        Me.GroupBox1.Controls.Add(Me.lblPasswd)
        Me.GroupBox1.Controls.Add(Me.btnOpenProxyDir)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(714, 171)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "プロキシ設定"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(41, 142)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(178, 12)
        Me.Label3.TabIndex = 63
        Me.Label3.Text = "設定フォルダ内にある設定変更バッチ"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(379, 142)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(108, 12)
        Me.Label8.TabIndex = 62
        Me.Label8.Text = "をダブルクリックします。"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(41, 88)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(178, 12)
        Me.Label7.TabIndex = 61
        Me.Label7.Text = "設定フォルダ内にある設定変更バッチ"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(379, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(108, 12)
        Me.Label6.TabIndex = 60
        Me.Label6.Text = "をダブルクリックします。"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(222, 142)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(154, 12)
        Me.Label5.TabIndex = 59
        Me.Label5.Text = "「Set_Proxy_Auth0_config.bat」"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 118)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(228, 12)
        Me.Label4.TabIndex = 58
        Me.Label4.Text = "プロキシ認証を行わない設定に変更する場合は"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(205, 12)
        Me.Label2.TabIndex = 56
        Me.Label2.Text = "プロキシ認証を行う設定に変更する場合は"
        '
        'btnReLoadProxySetting
        '
        Me.btnReLoadProxySetting.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnReLoadProxySetting.Location = New System.Drawing.Point(622, 17)
        Me.btnReLoadProxySetting.Name = "btnReLoadProxySetting"
        Me.btnReLoadProxySetting.Size = New System.Drawing.Size(78, 28)
        Me.btnReLoadProxySetting.TabIndex = 2
        Me.btnReLoadProxySetting.Text = "再読み込み"
        Me.btnReLoadProxySetting.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(222, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(154, 12)
        Me.Label1.TabIndex = 54
        Me.Label1.Text = "「Set_Proxy_Auth1_config.bat」"
        '
        'cmbProxySet
        '
        Me.cmbProxySet.Enabled = False
        Me.cmbProxySet.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbProxySet.FormattingEnabled = True
        Me.cmbProxySet.Location = New System.Drawing.Point(548, 19)
        Me.cmbProxySet.Name = "cmbProxySet"
        Me.cmbProxySet.Size = New System.Drawing.Size(68, 26)
        Me.cmbProxySet.TabIndex = 53
        Me.cmbProxySet.Text = "しない"
        '
        'lblPasswd
        '
        Me.lblPasswd.AutoSize = True
        Me.lblPasswd.Location = New System.Drawing.Point(438, 24)
        Me.lblPasswd.Name = "lblPasswd"
        Me.lblPasswd.Size = New System.Drawing.Size(101, 12)
        Me.lblPasswd.TabIndex = 52
        Me.lblPasswd.Text = "現在のプロキシ設定"
        '
        'btnOpenProxyDir
        '
        Me.btnOpenProxyDir.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOpenProxyDir.Location = New System.Drawing.Point(18, 20)
        Me.btnOpenProxyDir.Name = "btnOpenProxyDir"
        Me.btnOpenProxyDir.Size = New System.Drawing.Size(130, 32)
        Me.btnOpenProxyDir.TabIndex = 1
        Me.btnOpenProxyDir.Text = "設定フォルダを開く"
        Me.btnOpenProxyDir.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.Location = New System.Drawing.Point(634, 371)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(92, 30)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.btnProxyUserRegist)
        Me.GroupBox2.Controls.Add(Me.txtProxyUserPass)
        Me.GroupBox2.Controls.Add(Me.txtProxyUserID)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 199)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(713, 166)
        Me.GroupBox2.TabIndex = 33
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "プロキシ認証"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(22, 28)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(243, 12)
        Me.Label11.TabIndex = 64
        Me.Label11.Text = "プロキシ認証で使用するユーザ情報を入力します。"
        '
        'btnProxyUserRegist
        '
        Me.btnProxyUserRegist.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnProxyUserRegist.Location = New System.Drawing.Point(114, 121)
        Me.btnProxyUserRegist.Name = "btnProxyUserRegist"
        Me.btnProxyUserRegist.Size = New System.Drawing.Size(66, 27)
        Me.btnProxyUserRegist.TabIndex = 5
        Me.btnProxyUserRegist.Text = "保存"
        Me.btnProxyUserRegist.UseVisualStyleBackColor = True
        '
        'txtProxyUserPass
        '
        Me.txtProxyUserPass.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtProxyUserPass.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtProxyUserPass.Location = New System.Drawing.Point(115, 88)
        Me.txtProxyUserPass.MaxLength = 25
        Me.txtProxyUserPass.Name = "txtProxyUserPass"
        Me.txtProxyUserPass.Size = New System.Drawing.Size(215, 25)
        Me.txtProxyUserPass.TabIndex = 4
        Me.txtProxyUserPass.UseSystemPasswordChar = True
        '
        'txtProxyUserID
        '
        Me.txtProxyUserID.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtProxyUserID.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtProxyUserID.Location = New System.Drawing.Point(115, 55)
        Me.txtProxyUserID.MaxLength = 25
        Me.txtProxyUserID.Name = "txtProxyUserID"
        Me.txtProxyUserID.Size = New System.Drawing.Size(215, 25)
        Me.txtProxyUserID.TabIndex = 3
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(35, 94)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(52, 12)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "パスワード"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(35, 61)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(46, 12)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "ユーザID"
        '
        'frmNWSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(737, 412)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmNWSetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ネットワーク設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOpenProxyDir As System.Windows.Forms.Button
    Friend WithEvents lblPasswd As System.Windows.Forms.Label
    Friend WithEvents cmbProxySet As System.Windows.Forms.ComboBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnReLoadProxySetting As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtProxyUserPass As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyUserID As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnProxyUserRegist As System.Windows.Forms.Button
End Class
