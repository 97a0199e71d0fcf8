' Adds prepared CSV files to the send-wait grid, enables the send and result panels once a login
' ID and office number are shown, and reads proxy credentials and the stored database version from
' SQLite. The menu handlers open each settings dialog modally, dispose it, and then rebuild the
' office tree and combo through dataRefresh. Proxy labels are reloaded only after the network
' dialog. updateDBVer only ever raises the version stored in m_systems.
Imports System.IO
Imports DensoSeikyuAPILibrary
Imports kaigodenso.SQLiteManager
Imports System.Globalization
Imports System.Security.Cryptography.X509Certificates

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "フィールド"


#End Region

#Region "プライベート"
    ''' <summary>
    ''' Rejects a path already in the grid by rebuilding each row's folder and file name into one
    ''' path and comparing it with the new file's path.
    ''' </summary>
    Private Sub dgvSendWaitListAdd(filepath As String)
        MyLogger.Info("[dgvSendWaitListAdd] START")

        ' The DateTime is turned into text in the current culture's format, so the grid shows the
        ' date as the machine formats it.
        Dim make_date As String = File.GetCreationTime(filepath)
        Dim file_name As String = Path.GetFileName(filepath)
        Dim folder_name As String = Path.GetDirectoryName(filepath)
        Dim full_path As String = Path.Combine(folder_name, file_name)

        For Each dgrow As DataGridViewRow In Me.dgvSendWaitList.Rows
            Dim d_folder_name As String = dgrow.Cells("folder_name").Value.ToString
            Dim d_file_name As String = dgrow.Cells("file_name").Value.ToString
            Dim d_fullPath As String = Path.Combine(d_folder_name, d_file_name)
            MyLogger.Info("[送信設定CSVファイルパス] " & d_fullPath)

            ' String.Equals is ordinal and case-sensitive, so a path that differs only in letter
            ' case is treated as a different file and added.
            If d_fullPath.Equals(full_path) Then
                MessageBox.Show("既に送信処理に登録されています。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Next

        Dim idx As Integer = 0

        Me.dgvSendWaitList.Rows.Add()
        ' The new row is taken to be the last one, and its cells are filled through that index.
        idx = Me.dgvSendWaitList.Rows.Count - 1
        Me.dgvSendWaitList.Rows(idx).Cells("make_date").Value = make_date
        Me.dgvSendWaitList.Rows(idx).Cells("file_name").Value = file_name
        Me.dgvSendWaitList.Rows(idx).Cells("folder_name").Value = folder_name
        Me.dgvSendWaitList.Rows(idx).Cells("del").Value = "解除"

        MyLogger.Info("[作成日時 make_date] " & make_date)
        MyLogger.Info("[ファイル名 file_name] " & file_name)
        MyLogger.Info("[フォルダ名 folder_name] " & folder_name)

        Me.ToolStripStatusLabel1.Text = "署名送信する場合は「送信」ボタンをクリックして下さい。"
    End Sub

    ''' <summary>
    ''' ボタン有効判定
    ''' </summary>
    Private Sub pblEnableHantei()
        Dim login_id As String = Me.lblLoginID.Text
        Dim jigyosyo_bango As String = Me.lblJigyoshoBango.Text
        Dim idx As Integer = Me.TabPageCtrl.SelectedIndex
        Dim bl As Boolean = True

        ' The panel stays disabled while either label is empty, for example before an office is
        ' picked in the tree.
        If (String.IsNullOrEmpty(login_id) Or String.IsNullOrEmpty(jigyosyo_bango)) Then
            bl = False

            Me.ToolStripStatusLabel1.Text = "画面左のツリーから対象の事業所を選択してください。"
        Else
            Me.ToolStripStatusLabel1.Text = String.Empty
        End If

        ' Only the panel on the selected tab changes: tab 0 sets the send panel, tab 1 the result
        ' panel, and other tabs change nothing.
        Select Case idx
            Case 0
                Me.pnlSend.Enabled = bl
            Case 1
                Me.pnlKekka.Enabled = bl
        End Select
    End Sub

    Private Sub dataRefresh()
        ' Clearing both controls first lets makeTree fill them from empty, so entries are not
        ' duplicated.
        Me.tvJigyosyo.Nodes.Clear()
        Me.cmbJigyosyoCd.Items.Clear()
        makeTree()
    End Sub

    Private Sub setProxyUser()
        MyLogger.Info("[setProxyUser] START")

        Try
            Dim obj As New m_common_settings
            Dim userid As String = obj.getByName("PROXY_USERID", clsSQLite)
            Dim userpasswd As String = obj.getByName("PROXY_USERPASSWD", clsSQLite)

            Me.lblProxyUserid.Text = userid
            Me.lblProxyPasswd.Text = userpasswd
        Catch ex As Exception
            Throw ex
        End Try
        MyLogger.Info("[setProxyUser] END")
    End Sub

    ''' <summary>
    ''' DBマスタのVerを更新する
    ''' </summary>
    Private Sub updateDBVer()

        Try
            Dim objm As New m_systems
            Dim dt_now As DateTime = DateTime.Now
            Dim dbver As String = String.Empty
            ' This is the schema version the program expects, and it is compared with the stored
            ' one.
            Dim program_db_ver As New System.Version("1.1.0")

            ' Only the newest row by id is read, and its db_ver is treated as the current database
            ' version.
            Dim dt As DataTable = clsSQLite.ExecuteQuery(
                String.Format("SELECT * FROM {0} ORDER BY id DESC LIMIT 1", "m_systems"))

            If dt Is Nothing Then
                MyLogger.Info("m_systemsのデータが取得できませんでした。")
                Return
            End If

            If dt.Rows.Count > 0 Then '更新
                ' db_ver has to parse as a System.Version, or the constructor throws.
                dbver = dt.Rows(0)("db_ver")
                Dim db_db_ver As New System.Version(dbver)

                ' CompareTo returns 1 only when the program version is higher. With a stored 1.0.5
                ' the version is raised to 1.1.0, while a stored 1.1.0 or 1.2.0 stays as it is.
                If program_db_ver.CompareTo(db_db_ver) = 1 Then '==-1 < / ==0 = / ==1 >
                    objm.DbVer = Convert.ToString(program_db_ver)
                    ' Invariant formatting keeps the stored timestamp the same whatever the user's
                    ' culture.
                    objm.DbVerUpdated = dt_now.ToString("yyyy/MM/dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo)
                    objm.regist()
                    MyLogger.Info("m_systemsのDbVerを更新しました。")
                End If
            Else
                ' An empty m_systems table gets its first version row here.
                objm.DbVer = Convert.ToString(program_db_ver)
                objm.DbVerUpdated = dt_now.ToString("yyyy/MM/dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo)
                objm.regist()
                MyLogger.Info("m_systemsに新規DbVerを追加しました。")
            End If

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "メニューイベント"

    Private Sub 接続先情報ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 接続先情報ToolStripMenuItem.Click
        Try
            Dim f As New frmJigyoshoSetup
            Call f.ShowDialog(Me)
            Call f.Dispose()

            ' The dialog has closed by this point, so rebuilding the tree shows any office changes
            ' made in it.
            dataRefresh()
        Catch ex As Exception
            Call ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub

    Private Sub 復号ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 復号ToolStripMenuItem.Click
        Try
            Dim f As New frmFukugou
            Call f.ShowDialog(Me)
            Call f.Dispose()

            dataRefresh()
        Catch ex As Exception
            Call ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub

    Private Sub ネットワーク設定ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ネットワーク設定ToolStripMenuItem.Click
        Try
            Dim f As New frmNWSetting
            Call f.ShowDialog(Me)
            Call f.Dispose()

            dataRefresh()
            ' The proxy labels are read from the settings table again, so credentials edited in
            ' the dialog appear.
            setProxyUser()
        Catch ex As Exception
            Call ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub

    Private Sub バージョン情報ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles バージョン情報ToolStripMenuItem.Click
        Try

            Dim f As New FrmVersion
            Call f.ShowDialog(Me)
            Call f.Dispose()
        Catch ex As Exception
            Call ErrDialog.ErrorDialogOpen(ex, "")
        End Try

    End Sub

    Private Sub 終了ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 終了ToolStripMenuItem.Click
        Close()
    End Sub


#End Region

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally makes sure the base form is disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。

End Class
