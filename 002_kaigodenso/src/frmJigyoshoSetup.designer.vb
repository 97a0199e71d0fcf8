<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmJigyoshoSetup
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmJigyoshoSetup))
        Me.grpRegistedJigyosho = New System.Windows.Forms.GroupBox()
        Me.btnUserRegist = New System.Windows.Forms.Button()
        Me.dgvUser = New System.Windows.Forms.DataGridView()
        Me.users_user_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.users_name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.users_passwd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.users_sort = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.users_msg_dsp_flg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.users_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.etc1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.last_time = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.etc2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.etc3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.etc4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.etc5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnUserDown = New System.Windows.Forms.Button()
        Me.btnUserUp = New System.Windows.Forms.Button()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.PnlJigyosho = New System.Windows.Forms.Panel()
        Me.btnRegist = New System.Windows.Forms.Button()
        Me.grpJigyosho = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnJigyoshoDown = New System.Windows.Forms.Button()
        Me.btnJigyoshoUp = New System.Windows.Forms.Button()
        Me.listJigyosho = New System.Windows.Forms.ListBox()
        Me.btnRightJigyosho = New System.Windows.Forms.Button()
        Me.btnLeftJigyosho = New System.Windows.Forms.Button()
        Me.lblJigyoshoNum = New System.Windows.Forms.Label()
        Me.txtJigyoshoNum = New System.Windows.Forms.TextBox()
        Me.grpUser = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chckNonMsg = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnDel = New System.Windows.Forms.Button()
        Me.lblPasswd = New System.Windows.Forms.Label()
        Me.lblUserID = New System.Windows.Forms.Label()
        Me.txtPasswd = New System.Windows.Forms.TextBox()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.user_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.passwd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.msg_dsp_flg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.del_flg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.statusLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.grpRegistedJigyosho.SuspendLayout()
        CType(Me.dgvUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlJigyosho.SuspendLayout()
        Me.grpJigyosho.SuspendLayout()
        Me.grpUser.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpRegistedJigyosho
        '
        Me.grpRegistedJigyosho.Controls.Add(Me.btnUserRegist)
        Me.grpRegistedJigyosho.Controls.Add(Me.dgvUser)
        Me.grpRegistedJigyosho.Controls.Add(Me.btnUserDown)
        Me.grpRegistedJigyosho.Controls.Add(Me.btnUserUp)
        Me.grpRegistedJigyosho.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpRegistedJigyosho.Location = New System.Drawing.Point(12, 10)
        Me.grpRegistedJigyosho.Name = "grpRegistedJigyosho"
        Me.grpRegistedJigyosho.Size = New System.Drawing.Size(219, 488)
        Me.grpRegistedJigyosho.TabIndex = 0
        Me.grpRegistedJigyosho.TabStop = False
        Me.grpRegistedJigyosho.Text = "現在登録されている事業所"
        '
        'btnUserRegist
        '
        Me.btnUserRegist.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnUserRegist.Location = New System.Drawing.Point(139, 454)
        Me.btnUserRegist.Name = "btnUserRegist"
        Me.btnUserRegist.Size = New System.Drawing.Size(76, 27)
        Me.btnUserRegist.TabIndex = 63
        Me.btnUserRegist.Text = "並び順保存"
        Me.btnUserRegist.UseVisualStyleBackColor = True
        '
        'dgvUser
        '
        Me.dgvUser.AllowUserToAddRows = False
        Me.dgvUser.AllowUserToDeleteRows = False
        Me.dgvUser.AllowUserToResizeColumns = False
        Me.dgvUser.AllowUserToResizeRows = False
        Me.dgvUser.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUser.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.users_user_id, Me.users_name, Me.users_passwd, Me.users_sort, Me.users_msg_dsp_flg, Me.users_id, Me.etc1, Me.last_time, Me.etc2, Me.etc3, Me.etc4, Me.etc5})
        Me.dgvUser.Location = New System.Drawing.Point(5, 22)
        Me.dgvUser.MultiSelect = False
        Me.dgvUser.Name = "dgvUser"
        Me.dgvUser.ReadOnly = True
        Me.dgvUser.RowHeadersVisible = False
        Me.dgvUser.RowTemplate.Height = 21
        Me.dgvUser.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvUser.Size = New System.Drawing.Size(181, 425)
        Me.dgvUser.TabIndex = 60
        '
        'users_user_id
        '
        Me.users_user_id.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.users_user_id.DataPropertyName = "user_id"
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.users_user_id.DefaultCellStyle = DataGridViewCellStyle2
        Me.users_user_id.HeaderText = "ユーザID"
        Me.users_user_id.Name = "users_user_id"
        Me.users_user_id.ReadOnly = True
        Me.users_user_id.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'users_name
        '
        Me.users_name.DataPropertyName = "name"
        Me.users_name.HeaderText = "users_name"
        Me.users_name.Name = "users_name"
        Me.users_name.ReadOnly = True
        Me.users_name.Visible = False
        '
        'users_passwd
        '
        Me.users_passwd.DataPropertyName = "passwd"
        Me.users_passwd.HeaderText = "users_passwd"
        Me.users_passwd.Name = "users_passwd"
        Me.users_passwd.ReadOnly = True
        Me.users_passwd.Visible = False
        '
        'users_sort
        '
        Me.users_sort.DataPropertyName = "sort"
        Me.users_sort.HeaderText = "users_sort"
        Me.users_sort.Name = "users_sort"
        Me.users_sort.ReadOnly = True
        Me.users_sort.Visible = False
        '
        'users_msg_dsp_flg
        '
        Me.users_msg_dsp_flg.DataPropertyName = "msg_dsp_flg"
        Me.users_msg_dsp_flg.HeaderText = "users_msg_dsp_flg"
        Me.users_msg_dsp_flg.Name = "users_msg_dsp_flg"
        Me.users_msg_dsp_flg.ReadOnly = True
        Me.users_msg_dsp_flg.Visible = False
        '
        'users_id
        '
        Me.users_id.DataPropertyName = "id"
        Me.users_id.HeaderText = "users_id"
        Me.users_id.Name = "users_id"
        Me.users_id.ReadOnly = True
        Me.users_id.Visible = False
        '
        'etc1
        '
        Me.etc1.DataPropertyName = "etc1"
        Me.etc1.HeaderText = "etc1"
        Me.etc1.Name = "etc1"
        Me.etc1.ReadOnly = True
        Me.etc1.Visible = False
        '
        'last_time
        '
        Me.last_time.DataPropertyName = "last_time"
        Me.last_time.HeaderText = "last_time"
        Me.last_time.Name = "last_time"
        Me.last_time.ReadOnly = True
        Me.last_time.Visible = False
        '
        'etc2
        '
        Me.etc2.DataPropertyName = "etc2"
        Me.etc2.HeaderText = "etc2"
        Me.etc2.Name = "etc2"
        Me.etc2.ReadOnly = True
        Me.etc2.Visible = False
        '
        'etc3
        '
        Me.etc3.DataPropertyName = "etc3"
        Me.etc3.HeaderText = "etc3"
        Me.etc3.Name = "etc3"
        Me.etc3.ReadOnly = True
        Me.etc3.Visible = False
        '
        'etc4
        '
        Me.etc4.DataPropertyName = "etc4"
        Me.etc4.HeaderText = "etc4"
        Me.etc4.Name = "etc4"
        Me.etc4.ReadOnly = True
        Me.etc4.Visible = False
        '
        'etc5
        '
        Me.etc5.DataPropertyName = "etc5"
        Me.etc5.HeaderText = "etc5"
        Me.etc5.Name = "etc5"
        Me.etc5.ReadOnly = True
        Me.etc5.Visible = False
        '
        'btnUserDown
        '
        Me.btnUserDown.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnUserDown.Location = New System.Drawing.Point(190, 238)
        Me.btnUserDown.Name = "btnUserDown"
        Me.btnUserDown.Size = New System.Drawing.Size(25, 210)
        Me.btnUserDown.TabIndex = 62
        Me.btnUserDown.Text = "↓"
        Me.btnUserDown.UseVisualStyleBackColor = True
        '
        'btnUserUp
        '
        Me.btnUserUp.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnUserUp.Location = New System.Drawing.Point(190, 21)
        Me.btnUserUp.Name = "btnUserUp"
        Me.btnUserUp.Size = New System.Drawing.Size(25, 210)
        Me.btnUserUp.TabIndex = 61
        Me.btnUserUp.Text = "↑"
        Me.btnUserUp.UseVisualStyleBackColor = True
        '
        'btnNew
        '
        Me.btnNew.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnNew.Location = New System.Drawing.Point(237, 18)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(92, 30)
        Me.btnNew.TabIndex = 7
        Me.btnNew.Text = "新規モード"
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'PnlJigyosho
        '
        Me.PnlJigyosho.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlJigyosho.Controls.Add(Me.btnRegist)
        Me.PnlJigyosho.Controls.Add(Me.grpJigyosho)
        Me.PnlJigyosho.Controls.Add(Me.grpUser)
        Me.PnlJigyosho.Location = New System.Drawing.Point(237, 52)
        Me.PnlJigyosho.Name = "PnlJigyosho"
        Me.PnlJigyosho.Size = New System.Drawing.Size(488, 445)
        Me.PnlJigyosho.TabIndex = 9
        '
        'btnRegist
        '
        Me.btnRegist.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRegist.Location = New System.Drawing.Point(388, 409)
        Me.btnRegist.Name = "btnRegist"
        Me.btnRegist.Size = New System.Drawing.Size(92, 30)
        Me.btnRegist.TabIndex = 50
        Me.btnRegist.Text = "保存"
        Me.btnRegist.UseVisualStyleBackColor = True
        '
        'grpJigyosho
        '
        Me.grpJigyosho.Controls.Add(Me.Label3)
        Me.grpJigyosho.Controls.Add(Me.Label2)
        Me.grpJigyosho.Controls.Add(Me.btnJigyoshoDown)
        Me.grpJigyosho.Controls.Add(Me.btnJigyoshoUp)
        Me.grpJigyosho.Controls.Add(Me.listJigyosho)
        Me.grpJigyosho.Controls.Add(Me.btnRightJigyosho)
        Me.grpJigyosho.Controls.Add(Me.btnLeftJigyosho)
        Me.grpJigyosho.Controls.Add(Me.lblJigyoshoNum)
        Me.grpJigyosho.Controls.Add(Me.txtJigyoshoNum)
        Me.grpJigyosho.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpJigyosho.Location = New System.Drawing.Point(9, 156)
        Me.grpJigyosho.Name = "grpJigyosho"
        Me.grpJigyosho.Size = New System.Drawing.Size(470, 251)
        Me.grpJigyosho.TabIndex = 4
        Me.grpJigyosho.TabStop = False
        Me.grpJigyosho.Text = "事業所設定"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.Location = New System.Drawing.Point(7, 227)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(337, 17)
        Me.Label3.TabIndex = 54
        Me.Label3.Text = "事業所番号の3桁目以外は半角数字（0～9）を入力してください。"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Navy
        Me.Label2.Location = New System.Drawing.Point(7, 210)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(398, 17)
        Me.Label2.TabIndex = 53
        Me.Label2.Text = "事業所番号の3桁目は（0～9、A～H、J～N、P、R～Z）を入力してください。"
        '
        'btnJigyoshoDown
        '
        Me.btnJigyoshoDown.Location = New System.Drawing.Point(441, 115)
        Me.btnJigyoshoDown.Name = "btnJigyoshoDown"
        Me.btnJigyoshoDown.Size = New System.Drawing.Size(25, 90)
        Me.btnJigyoshoDown.TabIndex = 25
        Me.btnJigyoshoDown.Text = "↓"
        Me.btnJigyoshoDown.UseVisualStyleBackColor = True
        '
        'btnJigyoshoUp
        '
        Me.btnJigyoshoUp.Location = New System.Drawing.Point(441, 19)
        Me.btnJigyoshoUp.Name = "btnJigyoshoUp"
        Me.btnJigyoshoUp.Size = New System.Drawing.Size(25, 90)
        Me.btnJigyoshoUp.TabIndex = 24
        Me.btnJigyoshoUp.Text = "↑"
        Me.btnJigyoshoUp.UseVisualStyleBackColor = True
        '
        'listJigyosho
        '
        Me.listJigyosho.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.listJigyosho.FormattingEnabled = True
        Me.listJigyosho.ItemHeight = 18
        Me.listJigyosho.Location = New System.Drawing.Point(273, 20)
        Me.listJigyosho.Name = "listJigyosho"
        Me.listJigyosho.Size = New System.Drawing.Size(165, 184)
        Me.listJigyosho.TabIndex = 23
        '
        'btnRightJigyosho
        '
        Me.btnRightJigyosho.Location = New System.Drawing.Point(234, 19)
        Me.btnRightJigyosho.Name = "btnRightJigyosho"
        Me.btnRightJigyosho.Size = New System.Drawing.Size(34, 30)
        Me.btnRightJigyosho.TabIndex = 21
        Me.btnRightJigyosho.Text = "→"
        Me.btnRightJigyosho.UseVisualStyleBackColor = True
        '
        'btnLeftJigyosho
        '
        Me.btnLeftJigyosho.Location = New System.Drawing.Point(234, 55)
        Me.btnLeftJigyosho.Name = "btnLeftJigyosho"
        Me.btnLeftJigyosho.Size = New System.Drawing.Size(34, 30)
        Me.btnLeftJigyosho.TabIndex = 22
        Me.btnLeftJigyosho.Text = "←"
        Me.btnLeftJigyosho.UseVisualStyleBackColor = True
        '
        'lblJigyoshoNum
        '
        Me.lblJigyoshoNum.AutoSize = True
        Me.lblJigyoshoNum.Location = New System.Drawing.Point(13, 23)
        Me.lblJigyoshoNum.Name = "lblJigyoshoNum"
        Me.lblJigyoshoNum.Size = New System.Drawing.Size(68, 18)
        Me.lblJigyoshoNum.TabIndex = 2
        Me.lblJigyoshoNum.Text = "事業所番号"
        '
        'txtJigyoshoNum
        '
        Me.txtJigyoshoNum.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtJigyoshoNum.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtJigyoshoNum.Location = New System.Drawing.Point(87, 19)
        Me.txtJigyoshoNum.MaxLength = 10
        Me.txtJigyoshoNum.Name = "txtJigyoshoNum"
        Me.txtJigyoshoNum.Size = New System.Drawing.Size(142, 25)
        Me.txtJigyoshoNum.TabIndex = 20
        '
        'grpUser
        '
        Me.grpUser.Controls.Add(Me.Label4)
        Me.grpUser.Controls.Add(Me.chckNonMsg)
        Me.grpUser.Controls.Add(Me.Label1)
        Me.grpUser.Controls.Add(Me.btnDel)
        Me.grpUser.Controls.Add(Me.lblPasswd)
        Me.grpUser.Controls.Add(Me.lblUserID)
        Me.grpUser.Controls.Add(Me.txtPasswd)
        Me.grpUser.Controls.Add(Me.txtUserID)
        Me.grpUser.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpUser.Location = New System.Drawing.Point(9, 8)
        Me.grpUser.Name = "grpUser"
        Me.grpUser.Size = New System.Drawing.Size(470, 144)
        Me.grpUser.TabIndex = 2
        Me.grpUser.TabStop = False
        Me.grpUser.Text = "ユーザ情報"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Location = New System.Drawing.Point(95, 122)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(261, 17)
        Me.Label4.TabIndex = 54
        Me.Label4.Text = "（送受信完了やエラーメッセージは表示されます）"
        '
        'chckNonMsg
        '
        Me.chckNonMsg.AutoSize = True
        Me.chckNonMsg.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chckNonMsg.ForeColor = System.Drawing.Color.Navy
        Me.chckNonMsg.Location = New System.Drawing.Point(87, 103)
        Me.chckNonMsg.Name = "chckNonMsg"
        Me.chckNonMsg.Size = New System.Drawing.Size(377, 21)
        Me.chckNonMsg.TabIndex = 53
        Me.chckNonMsg.Text = "ﾊﾟｽﾜｰﾄﾞを保存する（送受信中の確認メッセージ表示を省略できます）"
        Me.chckNonMsg.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(87, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(340, 17)
        Me.Label1.TabIndex = 52
        Me.Label1.Text = "'KJ'で始まる14桁、または'HD'で始まる12桁を設定してください。"
        '
        'btnDel
        '
        Me.btnDel.Location = New System.Drawing.Point(373, 15)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(92, 30)
        Me.btnDel.TabIndex = 51
        Me.btnDel.Text = "削除"
        Me.btnDel.UseVisualStyleBackColor = True
        '
        'lblPasswd
        '
        Me.lblPasswd.AutoSize = True
        Me.lblPasswd.Location = New System.Drawing.Point(13, 81)
        Me.lblPasswd.Name = "lblPasswd"
        Me.lblPasswd.Size = New System.Drawing.Size(68, 18)
        Me.lblPasswd.TabIndex = 3
        Me.lblPasswd.Text = "パスワード"
        '
        'lblUserID
        '
        Me.lblUserID.AutoSize = True
        Me.lblUserID.Location = New System.Drawing.Point(13, 32)
        Me.lblUserID.Name = "lblUserID"
        Me.lblUserID.Size = New System.Drawing.Size(58, 18)
        Me.lblUserID.TabIndex = 2
        Me.lblUserID.Text = "ユーザID"
        '
        'txtPasswd
        '
        Me.txtPasswd.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasswd.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPasswd.Location = New System.Drawing.Point(87, 77)
        Me.txtPasswd.MaxLength = 16
        Me.txtPasswd.Name = "txtPasswd"
        Me.txtPasswd.Size = New System.Drawing.Size(153, 25)
        Me.txtPasswd.TabIndex = 1
        '
        'txtUserID
        '
        Me.txtUserID.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUserID.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtUserID.Location = New System.Drawing.Point(87, 28)
        Me.txtUserID.MaxLength = 14
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.Size = New System.Drawing.Size(153, 25)
        Me.txtUserID.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.Location = New System.Drawing.Point(634, 18)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(92, 30)
        Me.btnClose.TabIndex = 10
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'user_id
        '
        Me.user_id.Name = "user_id"
        '
        'passwd
        '
        Me.passwd.Name = "passwd"
        '
        'msg_dsp_flg
        '
        Me.msg_dsp_flg.Name = "msg_dsp_flg"
        '
        'del_flg
        '
        Me.del_flg.Name = "del_flg"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusLbl})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 501)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(732, 22)
        Me.StatusStrip1.TabIndex = 11
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'statusLbl
        '
        Me.statusLbl.ForeColor = System.Drawing.Color.Navy
        Me.statusLbl.Name = "statusLbl"
        Me.statusLbl.Size = New System.Drawing.Size(119, 17)
        Me.statusLbl.Text = "ToolStripStatusLabel1"
        '
        'frmJigyoshoSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(732, 523)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.grpRegistedJigyosho)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.PnlJigyosho)
        Me.Controls.Add(Me.btnNew)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmJigyoshoSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "事業所設定"
        Me.grpRegistedJigyosho.ResumeLayout(False)
        CType(Me.dgvUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlJigyosho.ResumeLayout(False)
        Me.grpJigyosho.ResumeLayout(False)
        Me.grpJigyosho.PerformLayout()
        Me.grpUser.ResumeLayout(False)
        Me.grpUser.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpRegistedJigyosho As System.Windows.Forms.GroupBox
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents PnlJigyosho As System.Windows.Forms.Panel
    Friend WithEvents grpJigyosho As System.Windows.Forms.GroupBox
    Friend WithEvents btnRightJigyosho As System.Windows.Forms.Button
    Friend WithEvents btnLeftJigyosho As System.Windows.Forms.Button
    Friend WithEvents lblJigyoshoNum As System.Windows.Forms.Label
    Friend WithEvents txtJigyoshoNum As System.Windows.Forms.TextBox
    Friend WithEvents grpUser As System.Windows.Forms.GroupBox
    Friend WithEvents lblPasswd As System.Windows.Forms.Label
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents txtPasswd As System.Windows.Forms.TextBox
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRegist As System.Windows.Forms.Button
    Friend WithEvents listJigyosho As System.Windows.Forms.ListBox
    Friend WithEvents user_id As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents passwd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents msg_dsp_flg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents del_flg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvUser As System.Windows.Forms.DataGridView
    Friend WithEvents btnUserUp As System.Windows.Forms.Button
    Friend WithEvents btnUserDown As System.Windows.Forms.Button
    Friend WithEvents btnUserRegist As System.Windows.Forms.Button
    Friend WithEvents btnJigyoshoDown As System.Windows.Forms.Button
    Friend WithEvents btnJigyoshoUp As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents statusLbl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chckNonMsg As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents users_user_id As DataGridViewTextBoxColumn
    Friend WithEvents users_name As DataGridViewTextBoxColumn
    Friend WithEvents users_passwd As DataGridViewTextBoxColumn
    Friend WithEvents users_sort As DataGridViewTextBoxColumn
    Friend WithEvents users_msg_dsp_flg As DataGridViewTextBoxColumn
    Friend WithEvents users_id As DataGridViewTextBoxColumn
    Friend WithEvents etc1 As DataGridViewTextBoxColumn
    Friend WithEvents last_time As DataGridViewTextBoxColumn
    Friend WithEvents etc2 As DataGridViewTextBoxColumn
    Friend WithEvents etc3 As DataGridViewTextBoxColumn
    Friend WithEvents etc4 As DataGridViewTextBoxColumn
    Friend WithEvents etc5 As DataGridViewTextBoxColumn
End Class
