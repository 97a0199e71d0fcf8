Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.cmbJigyosyoCd = New System.Windows.Forms.ComboBox()
        Me.tvJigyosyo = New System.Windows.Forms.TreeView()
        Me.btnBrowser = New System.Windows.Forms.Button()
        Me.btnOutPDF = New System.Windows.Forms.Button()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblProxyPasswd = New System.Windows.Forms.Label()
        Me.lblProxyUserid = New System.Windows.Forms.Label()
        Me.lblJigyoshoPasswd = New System.Windows.Forms.Label()
        Me.lblJigyoshoBango = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblLoginID = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabPageCtrl = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.pnlSend = New System.Windows.Forms.Panel()
        Me.btnNewSendExe = New System.Windows.Forms.Button()
        Me.dgvSendWaitList = New System.Windows.Forms.DataGridView()
        Me.make_date = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.file_name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.folder_name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.del = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.btnNewSendWait = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.pnlKekka = New System.Windows.Forms.Panel()
        Me.dgvReacheList = New System.Windows.Forms.DataGridView()
        Me.reach_num = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.target_ym = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.basic_status_code = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.basic_status_name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sub_status_code = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sub_status_name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.reach_err_msg_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.reach_err_msg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cancel_request = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.cancel_number = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cancel_result = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.examine_result = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.linkKekkaPreY = New System.Windows.Forms.LinkLabel()
        Me.linkKekkaNextY = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnUpdateKekkaList = New System.Windows.Forms.Button()
        Me.cmbKekkaTargetM = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbKekkaTargetY = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pnlTuuchiBunsho = New System.Windows.Forms.TabPage()
        Me.btnTuuchiFileDownLoad = New System.Windows.Forms.Button()
        Me.dgvTuuchiList = New System.Windows.Forms.DataGridView()
        Me.shutoku_taisho = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.tsuchi_bunsho_no = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tsuchi_bunsho_name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.shori_taisho_nengetsu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.data_type = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.jyuryo_kakunin_status_code = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.jyuryo_kakunin_status_name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.shokuin_hakkou_nichiji = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.jyuryou_kakunin_nichiji = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ファイルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.終了ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ツールToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.接続先情報ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.復号ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ネットワーク設定ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ヘルプToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.バージョン情報ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlBody = New System.Windows.Forms.Panel()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabPageCtrl.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.pnlSend.SuspendLayout()
        CType(Me.dgvSendWaitList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.pnlKekka.SuspendLayout()
        CType(Me.dgvReacheList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTuuchiBunsho.SuspendLayout()
        CType(Me.dgvTuuchiList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.pnlBody.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Location = New System.Drawing.Point(1, 1)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmbJigyosyoCd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvJigyosyo)
        Me.SplitContainer1.Panel1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnBrowser)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOutPDF)
        Me.SplitContainer1.Panel2.Controls.Add(Me.WebBrowser1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabPageCtrl)
        Me.SplitContainer1.Size = New System.Drawing.Size(1004, 676)
        Me.SplitContainer1.SplitterDistance = 178
        Me.SplitContainer1.TabIndex = 3
        '
        'cmbJigyosyoCd
        '
        Me.cmbJigyosyoCd.BackColor = System.Drawing.SystemColors.Window
        Me.cmbJigyosyoCd.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbJigyosyoCd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJigyosyoCd.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbJigyosyoCd.FormattingEnabled = True
        Me.cmbJigyosyoCd.Location = New System.Drawing.Point(0, 0)
        Me.cmbJigyosyoCd.Name = "cmbJigyosyoCd"
        Me.cmbJigyosyoCd.Size = New System.Drawing.Size(176, 26)
        Me.cmbJigyosyoCd.TabIndex = 1
        '
        'tvJigyosyo
        '
        Me.tvJigyosyo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvJigyosyo.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tvJigyosyo.HideSelection = False
        Me.tvJigyosyo.Location = New System.Drawing.Point(0, 28)
        Me.tvJigyosyo.Name = "tvJigyosyo"
        Me.tvJigyosyo.Size = New System.Drawing.Size(176, 647)
        Me.tvJigyosyo.TabIndex = 0
        '
        'btnBrowser
        '
        Me.btnBrowser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowser.Image = CType(resources.GetObject("btnBrowser.Image"), System.Drawing.Image)
        Me.btnBrowser.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBrowser.Location = New System.Drawing.Point(636, 650)
        Me.btnBrowser.Name = "btnBrowser"
        Me.btnBrowser.Size = New System.Drawing.Size(101, 23)
        Me.btnBrowser.TabIndex = 39
        Me.btnBrowser.Text = "ブラウザで表示"
        Me.btnBrowser.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnBrowser.UseVisualStyleBackColor = True
        '
        'btnOutPDF
        '
        Me.btnOutPDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOutPDF.Image = CType(resources.GetObject("btnOutPDF.Image"), System.Drawing.Image)
        Me.btnOutPDF.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOutPDF.Location = New System.Drawing.Point(745, 650)
        Me.btnOutPDF.Name = "btnOutPDF"
        Me.btnOutPDF.Size = New System.Drawing.Size(68, 23)
        Me.btnOutPDF.TabIndex = 38
        Me.btnOutPDF.Text = "印刷"
        Me.btnOutPDF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnOutPDF.UseVisualStyleBackColor = True
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebBrowser1.Location = New System.Drawing.Point(3, 370)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(815, 278)
        Me.WebBrowser1.TabIndex = 36
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Info
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblProxyPasswd)
        Me.Panel1.Controls.Add(Me.lblProxyUserid)
        Me.Panel1.Controls.Add(Me.lblJigyoshoPasswd)
        Me.Panel1.Controls.Add(Me.lblJigyoshoBango)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.lblLoginID)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(820, 35)
        Me.Panel1.TabIndex = 17
        '
        'lblProxyPasswd
        '
        Me.lblProxyPasswd.AutoSize = True
        Me.lblProxyPasswd.Font = New System.Drawing.Font("メイリオ", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProxyPasswd.ForeColor = System.Drawing.Color.Navy
        Me.lblProxyPasswd.Location = New System.Drawing.Point(737, 17)
        Me.lblProxyPasswd.Name = "lblProxyPasswd"
        Me.lblProxyPasswd.Size = New System.Drawing.Size(42, 14)
        Me.lblProxyPasswd.TabIndex = 6
        Me.lblProxyPasswd.Text = "XXXXX"
        Me.lblProxyPasswd.Visible = False
        '
        'lblProxyUserid
        '
        Me.lblProxyUserid.AutoSize = True
        Me.lblProxyUserid.Font = New System.Drawing.Font("メイリオ", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProxyUserid.ForeColor = System.Drawing.Color.Navy
        Me.lblProxyUserid.Location = New System.Drawing.Point(737, 1)
        Me.lblProxyUserid.Name = "lblProxyUserid"
        Me.lblProxyUserid.Size = New System.Drawing.Size(42, 14)
        Me.lblProxyUserid.TabIndex = 5
        Me.lblProxyUserid.Text = "XXXXX"
        Me.lblProxyUserid.Visible = False
        '
        'lblJigyoshoPasswd
        '
        Me.lblJigyoshoPasswd.AutoSize = True
        Me.lblJigyoshoPasswd.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblJigyoshoPasswd.ForeColor = System.Drawing.Color.Navy
        Me.lblJigyoshoPasswd.Location = New System.Drawing.Point(530, 5)
        Me.lblJigyoshoPasswd.Name = "lblJigyoshoPasswd"
        Me.lblJigyoshoPasswd.Size = New System.Drawing.Size(164, 23)
        Me.lblJigyoshoPasswd.TabIndex = 4
        Me.lblJigyoshoPasswd.Text = "XXXXXXXXXXXXXX"
        Me.lblJigyoshoPasswd.Visible = False
        '
        'lblJigyoshoBango
        '
        Me.lblJigyoshoBango.AutoSize = True
        Me.lblJigyoshoBango.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblJigyoshoBango.ForeColor = System.Drawing.Color.Navy
        Me.lblJigyoshoBango.Location = New System.Drawing.Point(381, 6)
        Me.lblJigyoshoBango.Name = "lblJigyoshoBango"
        Me.lblJigyoshoBango.Size = New System.Drawing.Size(130, 23)
        Me.lblJigyoshoBango.TabIndex = 3
        Me.lblJigyoshoBango.Text = "123456789123"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Navy
        Me.Label10.Location = New System.Drawing.Point(289, 6)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(100, 23)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "事業所番号："
        '
        'lblLoginID
        '
        Me.lblLoginID.AutoSize = True
        Me.lblLoginID.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLoginID.ForeColor = System.Drawing.Color.Navy
        Me.lblLoginID.Location = New System.Drawing.Point(105, 6)
        Me.lblLoginID.Name = "lblLoginID"
        Me.lblLoginID.Size = New System.Drawing.Size(169, 23)
        Me.lblLoginID.TabIndex = 1
        Me.lblLoginID.Text = "KJ12345678912345"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Navy
        Me.Label7.Location = New System.Drawing.Point(8, 6)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(102, 23)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "ログインID："
        '
        'TabPageCtrl
        '
        Me.TabPageCtrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabPageCtrl.Controls.Add(Me.TabPage1)
        Me.TabPageCtrl.Controls.Add(Me.TabPage2)
        Me.TabPageCtrl.Controls.Add(Me.pnlTuuchiBunsho)
        Me.TabPageCtrl.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabPageCtrl.Location = New System.Drawing.Point(0, 36)
        Me.TabPageCtrl.Name = "TabPageCtrl"
        Me.TabPageCtrl.SelectedIndex = 0
        Me.TabPageCtrl.Size = New System.Drawing.Size(820, 338)
        Me.TabPageCtrl.TabIndex = 16
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.pnlSend)
        Me.TabPage1.Location = New System.Drawing.Point(4, 27)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(812, 307)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "送信処理"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'pnlSend
        '
        Me.pnlSend.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSend.Controls.Add(Me.btnNewSendExe)
        Me.pnlSend.Controls.Add(Me.dgvSendWaitList)
        Me.pnlSend.Controls.Add(Me.btnNewSendWait)
        Me.pnlSend.Location = New System.Drawing.Point(0, 0)
        Me.pnlSend.Name = "pnlSend"
        Me.pnlSend.Size = New System.Drawing.Size(812, 341)
        Me.pnlSend.TabIndex = 13
        '
        'btnNewSendExe
        '
        Me.btnNewSendExe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewSendExe.BackgroundImage = CType(resources.GetObject("btnNewSendExe.BackgroundImage"), System.Drawing.Image)
        Me.btnNewSendExe.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnNewSendExe.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnNewSendExe.Location = New System.Drawing.Point(665, 4)
        Me.btnNewSendExe.Name = "btnNewSendExe"
        Me.btnNewSendExe.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.btnNewSendExe.Size = New System.Drawing.Size(142, 31)
        Me.btnNewSendExe.TabIndex = 12
        Me.btnNewSendExe.Text = "送信実行"
        Me.btnNewSendExe.UseVisualStyleBackColor = True
        '
        'dgvSendWaitList
        '
        Me.dgvSendWaitList.AllowDrop = True
        Me.dgvSendWaitList.AllowUserToAddRows = False
        Me.dgvSendWaitList.AllowUserToDeleteRows = False
        Me.dgvSendWaitList.AllowUserToResizeRows = False
        Me.dgvSendWaitList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSendWaitList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSendWaitList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.make_date, Me.file_name, Me.folder_name, Me.del})
        Me.dgvSendWaitList.Location = New System.Drawing.Point(4, 37)
        Me.dgvSendWaitList.MultiSelect = False
        Me.dgvSendWaitList.Name = "dgvSendWaitList"
        Me.dgvSendWaitList.ReadOnly = True
        Me.dgvSendWaitList.RowHeadersVisible = False
        Me.dgvSendWaitList.RowTemplate.Height = 21
        Me.dgvSendWaitList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSendWaitList.Size = New System.Drawing.Size(803, 267)
        Me.dgvSendWaitList.TabIndex = 0
        '
        'make_date
        '
        DataGridViewCellStyle1.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.make_date.DefaultCellStyle = DataGridViewCellStyle1
        Me.make_date.HeaderText = "作成日時"
        Me.make_date.Name = "make_date"
        Me.make_date.ReadOnly = True
        Me.make_date.Width = 150
        '
        'file_name
        '
        DataGridViewCellStyle2.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.file_name.DefaultCellStyle = DataGridViewCellStyle2
        Me.file_name.HeaderText = "送信ファイル名"
        Me.file_name.Name = "file_name"
        Me.file_name.ReadOnly = True
        Me.file_name.Width = 220
        '
        'folder_name
        '
        DataGridViewCellStyle3.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.folder_name.DefaultCellStyle = DataGridViewCellStyle3
        Me.folder_name.HeaderText = "フォルダ名"
        Me.folder_name.Name = "folder_name"
        Me.folder_name.ReadOnly = True
        Me.folder_name.Width = 340
        '
        'del
        '
        Me.del.HeaderText = "解除"
        Me.del.Name = "del"
        Me.del.ReadOnly = True
        Me.del.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.del.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.del.Width = 70
        '
        'btnNewSendWait
        '
        Me.btnNewSendWait.BackgroundImage = CType(resources.GetObject("btnNewSendWait.BackgroundImage"), System.Drawing.Image)
        Me.btnNewSendWait.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnNewSendWait.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnNewSendWait.Location = New System.Drawing.Point(4, 4)
        Me.btnNewSendWait.Name = "btnNewSendWait"
        Me.btnNewSendWait.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.btnNewSendWait.Size = New System.Drawing.Size(140, 30)
        Me.btnNewSendWait.TabIndex = 11
        Me.btnNewSendWait.Text = "送信ファイル追加"
        Me.btnNewSendWait.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.pnlKekka)
        Me.TabPage2.Location = New System.Drawing.Point(4, 27)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(812, 307)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "送信結果"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'pnlKekka
        '
        Me.pnlKekka.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlKekka.Controls.Add(Me.dgvReacheList)
        Me.pnlKekka.Controls.Add(Me.linkKekkaPreY)
        Me.pnlKekka.Controls.Add(Me.linkKekkaNextY)
        Me.pnlKekka.Controls.Add(Me.Label1)
        Me.pnlKekka.Controls.Add(Me.btnUpdateKekkaList)
        Me.pnlKekka.Controls.Add(Me.cmbKekkaTargetM)
        Me.pnlKekka.Controls.Add(Me.Label3)
        Me.pnlKekka.Controls.Add(Me.cmbKekkaTargetY)
        Me.pnlKekka.Controls.Add(Me.Label2)
        Me.pnlKekka.Location = New System.Drawing.Point(0, 0)
        Me.pnlKekka.Name = "pnlKekka"
        Me.pnlKekka.Size = New System.Drawing.Size(812, 304)
        Me.pnlKekka.TabIndex = 21
        '
        'dgvReacheList
        '
        Me.dgvReacheList.AllowDrop = True
        Me.dgvReacheList.AllowUserToAddRows = False
        Me.dgvReacheList.AllowUserToDeleteRows = False
        Me.dgvReacheList.AllowUserToResizeRows = False
        Me.dgvReacheList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvReacheList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvReacheList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.reach_num, Me.target_ym, Me.basic_status_code, Me.basic_status_name, Me.sub_status_code, Me.sub_status_name, Me.reach_err_msg_id, Me.reach_err_msg, Me.cancel_request, Me.cancel_number, Me.cancel_result, Me.examine_result})
        Me.dgvReacheList.Location = New System.Drawing.Point(1, 39)
        Me.dgvReacheList.MultiSelect = False
        Me.dgvReacheList.Name = "dgvReacheList"
        Me.dgvReacheList.ReadOnly = True
        Me.dgvReacheList.RowHeadersVisible = False
        Me.dgvReacheList.RowTemplate.Height = 21
        Me.dgvReacheList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvReacheList.Size = New System.Drawing.Size(809, 262)
        Me.dgvReacheList.TabIndex = 4
        '
        'reach_num
        '
        Me.reach_num.HeaderText = "到達番号"
        Me.reach_num.Name = "reach_num"
        Me.reach_num.ReadOnly = True
        Me.reach_num.Width = 150
        '
        'target_ym
        '
        Me.target_ym.HeaderText = "処理対象年月"
        Me.target_ym.Name = "target_ym"
        Me.target_ym.ReadOnly = True
        Me.target_ym.Width = 90
        '
        'basic_status_code
        '
        Me.basic_status_code.HeaderText = "基本ステータスコード"
        Me.basic_status_code.Name = "basic_status_code"
        Me.basic_status_code.ReadOnly = True
        '
        'basic_status_name
        '
        Me.basic_status_name.HeaderText = "状態１"
        Me.basic_status_name.Name = "basic_status_name"
        Me.basic_status_name.ReadOnly = True
        Me.basic_status_name.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.basic_status_name.Width = 115
        '
        'sub_status_code
        '
        Me.sub_status_code.HeaderText = "サブステータスコード"
        Me.sub_status_code.Name = "sub_status_code"
        Me.sub_status_code.ReadOnly = True
        '
        'sub_status_name
        '
        Me.sub_status_name.HeaderText = "状態２"
        Me.sub_status_name.Name = "sub_status_name"
        Me.sub_status_name.ReadOnly = True
        Me.sub_status_name.Width = 115
        '
        'reach_err_msg_id
        '
        Me.reach_err_msg_id.HeaderText = "到達エラーメッセージID"
        Me.reach_err_msg_id.Name = "reach_err_msg_id"
        Me.reach_err_msg_id.ReadOnly = True
        '
        'reach_err_msg
        '
        Me.reach_err_msg.HeaderText = "到達エラーメッセージ"
        Me.reach_err_msg.Name = "reach_err_msg"
        Me.reach_err_msg.ReadOnly = True
        Me.reach_err_msg.Width = 250
        '
        'cancel_request
        '
        Me.cancel_request.HeaderText = "取消依頼"
        Me.cancel_request.Name = "cancel_request"
        Me.cancel_request.ReadOnly = True
        Me.cancel_request.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.cancel_request.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.cancel_request.Width = 120
        '
        'cancel_number
        '
        Me.cancel_number.HeaderText = "取消到達番号"
        Me.cancel_number.Name = "cancel_number"
        Me.cancel_number.ReadOnly = True
        Me.cancel_number.Visible = False
        Me.cancel_number.Width = 150
        '
        'cancel_result
        '
        Me.cancel_result.HeaderText = "取消結果取得"
        Me.cancel_result.Name = "cancel_result"
        Me.cancel_result.ReadOnly = True
        Me.cancel_result.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.cancel_result.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.cancel_result.Visible = False
        Me.cancel_result.Width = 90
        '
        'examine_result
        '
        Me.examine_result.HeaderText = "受付点検結果取得"
        Me.examine_result.Name = "examine_result"
        Me.examine_result.ReadOnly = True
        Me.examine_result.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.examine_result.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.examine_result.Width = 110
        '
        'linkKekkaPreY
        '
        Me.linkKekkaPreY.AutoSize = True
        Me.linkKekkaPreY.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.linkKekkaPreY.Location = New System.Drawing.Point(77, 11)
        Me.linkKekkaPreY.Name = "linkKekkaPreY"
        Me.linkKekkaPreY.Size = New System.Drawing.Size(45, 20)
        Me.linkKekkaPreY.TabIndex = 33
        Me.linkKekkaPreY.TabStop = True
        Me.linkKekkaPreY.Text = "<前月"
        Me.linkKekkaPreY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'linkKekkaNextY
        '
        Me.linkKekkaNextY.AutoSize = True
        Me.linkKekkaNextY.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.linkKekkaNextY.Location = New System.Drawing.Point(260, 10)
        Me.linkKekkaNextY.Name = "linkKekkaNextY"
        Me.linkKekkaNextY.Size = New System.Drawing.Size(45, 20)
        Me.linkKekkaNextY.TabIndex = 32
        Me.linkKekkaNextY.TabStop = True
        Me.linkKekkaNextY.Text = "翌月>"
        Me.linkKekkaNextY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(5, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 23)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "対象年月"
        '
        'btnUpdateKekkaList
        '
        Me.btnUpdateKekkaList.BackgroundImage = CType(resources.GetObject("btnUpdateKekkaList.BackgroundImage"), System.Drawing.Image)
        Me.btnUpdateKekkaList.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnUpdateKekkaList.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnUpdateKekkaList.Location = New System.Drawing.Point(309, 4)
        Me.btnUpdateKekkaList.Name = "btnUpdateKekkaList"
        Me.btnUpdateKekkaList.Padding = New System.Windows.Forms.Padding(22, 0, 0, 0)
        Me.btnUpdateKekkaList.Size = New System.Drawing.Size(91, 30)
        Me.btnUpdateKekkaList.TabIndex = 3
        Me.btnUpdateKekkaList.Text = "一覧更新"
        Me.btnUpdateKekkaList.UseVisualStyleBackColor = True
        '
        'cmbKekkaTargetM
        '
        Me.cmbKekkaTargetM.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbKekkaTargetM.FormattingEnabled = True
        Me.cmbKekkaTargetM.Location = New System.Drawing.Point(197, 7)
        Me.cmbKekkaTargetM.Name = "cmbKekkaTargetM"
        Me.cmbKekkaTargetM.Size = New System.Drawing.Size(40, 26)
        Me.cmbKekkaTargetM.TabIndex = 2
        Me.cmbKekkaTargetM.Text = "12"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(241, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(20, 18)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "月"
        '
        'cmbKekkaTargetY
        '
        Me.cmbKekkaTargetY.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbKekkaTargetY.FormattingEnabled = True
        Me.cmbKekkaTargetY.Location = New System.Drawing.Point(124, 7)
        Me.cmbKekkaTargetY.Name = "cmbKekkaTargetY"
        Me.cmbKekkaTargetY.Size = New System.Drawing.Size(52, 26)
        Me.cmbKekkaTargetY.TabIndex = 1
        Me.cmbKekkaTargetY.Text = "2017"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(176, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 18)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "年"
        '
        'pnlTuuchiBunsho
        '
        Me.pnlTuuchiBunsho.Controls.Add(Me.btnTuuchiFileDownLoad)
        Me.pnlTuuchiBunsho.Controls.Add(Me.dgvTuuchiList)
        Me.pnlTuuchiBunsho.Location = New System.Drawing.Point(4, 27)
        Me.pnlTuuchiBunsho.Name = "pnlTuuchiBunsho"
        Me.pnlTuuchiBunsho.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlTuuchiBunsho.Size = New System.Drawing.Size(812, 307)
        Me.pnlTuuchiBunsho.TabIndex = 2
        Me.pnlTuuchiBunsho.Text = "通知文書"
        Me.pnlTuuchiBunsho.UseVisualStyleBackColor = True
        '
        'btnTuuchiFileDownLoad
        '
        Me.btnTuuchiFileDownLoad.BackgroundImage = CType(resources.GetObject("btnTuuchiFileDownLoad.BackgroundImage"), System.Drawing.Image)
        Me.btnTuuchiFileDownLoad.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnTuuchiFileDownLoad.Location = New System.Drawing.Point(575, 4)
        Me.btnTuuchiFileDownLoad.Name = "btnTuuchiFileDownLoad"
        Me.btnTuuchiFileDownLoad.Size = New System.Drawing.Size(232, 30)
        Me.btnTuuchiFileDownLoad.TabIndex = 35
        Me.btnTuuchiFileDownLoad.Text = "通知文書ファイルダウンロード"
        Me.btnTuuchiFileDownLoad.UseVisualStyleBackColor = True
        '
        'dgvTuuchiList
        '
        Me.dgvTuuchiList.AllowDrop = True
        Me.dgvTuuchiList.AllowUserToAddRows = False
        Me.dgvTuuchiList.AllowUserToDeleteRows = False
        Me.dgvTuuchiList.AllowUserToResizeRows = False
        Me.dgvTuuchiList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvTuuchiList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTuuchiList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.shutoku_taisho, Me.tsuchi_bunsho_no, Me.tsuchi_bunsho_name, Me.shori_taisho_nengetsu, Me.data_type, Me.jyuryo_kakunin_status_code, Me.jyuryo_kakunin_status_name, Me.shokuin_hakkou_nichiji, Me.jyuryou_kakunin_nichiji})
        Me.dgvTuuchiList.Location = New System.Drawing.Point(0, 39)
        Me.dgvTuuchiList.MultiSelect = False
        Me.dgvTuuchiList.Name = "dgvTuuchiList"
        Me.dgvTuuchiList.RowHeadersVisible = False
        Me.dgvTuuchiList.RowTemplate.Height = 21
        Me.dgvTuuchiList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvTuuchiList.Size = New System.Drawing.Size(809, 257)
        Me.dgvTuuchiList.TabIndex = 5
        '
        'shutoku_taisho
        '
        Me.shutoku_taisho.FalseValue = "0"
        Me.shutoku_taisho.HeaderText = "取得対象"
        Me.shutoku_taisho.Name = "shutoku_taisho"
        Me.shutoku_taisho.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.shutoku_taisho.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.shutoku_taisho.TrueValue = "1"
        Me.shutoku_taisho.Width = 80
        '
        'tsuchi_bunsho_no
        '
        Me.tsuchi_bunsho_no.HeaderText = "通知文書番号"
        Me.tsuchi_bunsho_no.Name = "tsuchi_bunsho_no"
        Me.tsuchi_bunsho_no.Width = 120
        '
        'tsuchi_bunsho_name
        '
        Me.tsuchi_bunsho_name.HeaderText = "通知文書名"
        Me.tsuchi_bunsho_name.Name = "tsuchi_bunsho_name"
        '
        'shori_taisho_nengetsu
        '
        Me.shori_taisho_nengetsu.HeaderText = "処理対象年月"
        Me.shori_taisho_nengetsu.Name = "shori_taisho_nengetsu"
        Me.shori_taisho_nengetsu.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.shori_taisho_nengetsu.Width = 115
        '
        'data_type
        '
        Me.data_type.HeaderText = "データタイプ"
        Me.data_type.Name = "data_type"
        Me.data_type.Width = 110
        '
        'jyuryo_kakunin_status_code
        '
        Me.jyuryo_kakunin_status_code.HeaderText = "受領確認状態コード"
        Me.jyuryo_kakunin_status_code.Name = "jyuryo_kakunin_status_code"
        Me.jyuryo_kakunin_status_code.Width = 150
        '
        'jyuryo_kakunin_status_name
        '
        Me.jyuryo_kakunin_status_name.HeaderText = "受領確認状態名"
        Me.jyuryo_kakunin_status_name.Name = "jyuryo_kakunin_status_name"
        Me.jyuryo_kakunin_status_name.Width = 150
        '
        'shokuin_hakkou_nichiji
        '
        Me.shokuin_hakkou_nichiji.HeaderText = "職員発行日時"
        Me.shokuin_hakkou_nichiji.Name = "shokuin_hakkou_nichiji"
        Me.shokuin_hakkou_nichiji.Width = 200
        '
        'jyuryou_kakunin_nichiji
        '
        Me.jyuryou_kakunin_nichiji.HeaderText = "受領確認日時"
        Me.jyuryou_kakunin_nichiji.Name = "jyuryou_kakunin_nichiji"
        Me.jyuryou_kakunin_nichiji.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.jyuryou_kakunin_nichiji.Width = 150
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルToolStripMenuItem, Me.ツールToolStripMenuItem, Me.ヘルプToolStripMenuItem})
        Me.MenuStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MenuStrip1.Size = New System.Drawing.Size(1008, 26)
        Me.MenuStrip1.TabIndex = 5
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ファイルToolStripMenuItem
        '
        Me.ファイルToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.終了ToolStripMenuItem})
        Me.ファイルToolStripMenuItem.Name = "ファイルToolStripMenuItem"
        Me.ファイルToolStripMenuItem.Size = New System.Drawing.Size(68, 22)
        Me.ファイルToolStripMenuItem.Text = "ファイル"
        '
        '終了ToolStripMenuItem
        '
        Me.終了ToolStripMenuItem.Name = "終了ToolStripMenuItem"
        Me.終了ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.終了ToolStripMenuItem.Text = "終了"
        '
        'ツールToolStripMenuItem
        '
        Me.ツールToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.接続先情報ToolStripMenuItem, Me.復号ToolStripMenuItem, Me.ネットワーク設定ToolStripMenuItem})
        Me.ツールToolStripMenuItem.Name = "ツールToolStripMenuItem"
        Me.ツールToolStripMenuItem.Size = New System.Drawing.Size(56, 22)
        Me.ツールToolStripMenuItem.Text = "ツール"
        '
        '接続先情報ToolStripMenuItem
        '
        Me.接続先情報ToolStripMenuItem.Name = "接続先情報ToolStripMenuItem"
        Me.接続先情報ToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.接続先情報ToolStripMenuItem.Text = "事業所設定"
        '
        '復号ToolStripMenuItem
        '
        Me.復号ToolStripMenuItem.Name = "復号ToolStripMenuItem"
        Me.復号ToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.復号ToolStripMenuItem.Text = "復号ツール"
        '
        'ネットワーク設定ToolStripMenuItem
        '
        Me.ネットワーク設定ToolStripMenuItem.Name = "ネットワーク設定ToolStripMenuItem"
        Me.ネットワーク設定ToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.ネットワーク設定ToolStripMenuItem.Text = "ネットワーク設定"
        '
        'ヘルプToolStripMenuItem
        '
        Me.ヘルプToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.バージョン情報ToolStripMenuItem})
        Me.ヘルプToolStripMenuItem.Name = "ヘルプToolStripMenuItem"
        Me.ヘルプToolStripMenuItem.Size = New System.Drawing.Size(56, 22)
        Me.ヘルプToolStripMenuItem.Text = "ヘルプ"
        '
        'バージョン情報ToolStripMenuItem
        '
        Me.バージョン情報ToolStripMenuItem.Name = "バージョン情報ToolStripMenuItem"
        Me.バージョン情報ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.バージョン情報ToolStripMenuItem.Text = "バージョン情報"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 707)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1008, 22)
        Me.StatusStrip1.TabIndex = 10
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.ForeColor = System.Drawing.Color.Navy
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(119, 17)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'pnlBody
        '
        Me.pnlBody.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBody.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pnlBody.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBody.Controls.Add(Me.SplitContainer1)
        Me.pnlBody.Location = New System.Drawing.Point(0, 27)
        Me.pnlBody.Name = "pnlBody"
        Me.pnlBody.Size = New System.Drawing.Size(1008, 680)
        Me.pnlBody.TabIndex = 13
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 729)
        Me.Controls.Add(Me.pnlBody)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WebQKANクラウド版伝送ソフト"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPageCtrl.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.pnlSend.ResumeLayout(False)
        CType(Me.dgvSendWaitList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.pnlKekka.ResumeLayout(False)
        Me.pnlKekka.PerformLayout()
        CType(Me.dgvReacheList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTuuchiBunsho.ResumeLayout(False)
        CType(Me.dgvTuuchiList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.pnlBody.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
