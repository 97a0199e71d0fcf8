' Handles the main window's events: startup checks, the office tree and its combo box, tab
' switching, closing, and the send-wait and reach-result grids. Tree selection is the hub.
' AfterSelect works out the login ID and office number labels from where the selected node sits,
' looks up the password and loads the tab for that node. Switching tabs searches the tree for the
' matching child node and selects it, which runs AfterSelect again. Expanding a root sets the
' combo box, whose handler selects and expands that root, so the tree, combo and labels move
' together. The FindLoginIdFlg and FindJigyoshoBangoFlg fields are shared state for the tree
' search and are cleared before each search.
Imports DensoSeikyuAPILibrary
Imports System.Runtime.InteropServices
Imports System.IO
Imports Ionic.Zip
Imports System.Text.RegularExpressions
Imports System.Data.SQLite
Imports System.Globalization
Imports System.Net.Mail

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' Runs when the form first appears. If the combo has no offices, the user is sent to the
        ' office setup dialog, which is modal, and dataRefresh is called only after that dialog
        ' has closed and been disposed.
        Try
            '事業所のマスタ登録されていない場合はメッセージ表示
            If ((cmbJigyosyoCd.Items.Count = 0)) Then
                Dim msg As String = "ユーザ情報が登録されていません。" & vbCrLf & "【事業所設定画面】を開きますので、ユーザ情報を登録してください。"
                System.Windows.Forms.MessageBox.Show(msg, "情報", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                Me.pnlSend.Enabled = False
                Me.pnlKekka.Enabled = False
                '法人設定を表示

                Dim frmSet As New frmJigyoshoSetup()
                frmSet.ShowDialog(Me)
                frmSet.Dispose()
                dataRefresh()
            End If

            ' Both panels and the PDF and browser buttons start disabled whether or not setup ran;
            ' tab switching turns the panels on once the login and office labels have been filled
            ' from a tree node.
            Me.pnlSend.Enabled = False
            Me.pnlKekka.Enabled = False
            Me.btnOutPDF.Enabled = False
            Me.btnBrowser.Enabled = False
            Me.ToolStripStatusLabel1.Text = "画面左のツリーから対象の事業所を選択してください。"

        Catch expt As Exception
            Call ErrorDialogOpen(expt, "")
        End Try

    End Sub

    ''' <summary>
    ''' Selecting the matching top-level node raises AfterSelect, and ExpandAll raises AfterExpand,
    ''' which sets this combo again. Mono raises only SelectedIndexChanged when an item is picked,
    ''' so both events are handled.
    ''' </summary>
    Private Sub cmbJigyosyoCd_TextChanged(sender As Object, e As EventArgs) Handles cmbJigyosyoCd.TextChanged, cmbJigyosyoCd.SelectedIndexChanged
        ' Collapsing first leaves only the matching root open. Nodes below level 0 are skipped,
        ' and the loop stops at the first root whose text equals the combo text; if no root
        ' matches, nothing is selected.
        Me.tvJigyosyo.CollapseAll()
        For Each item As TreeNode In GetAllNodes(tvJigyosyo.Nodes)
            If item.Level = 0 Then
                If item.Text = cmbJigyosyoCd.Text Then
                    Me.tvJigyosyo.SelectedNode = item
                    Me.tvJigyosyo.Focus()
                    Me.tvJigyosyo.SelectedNode.ExpandAll()
                    Exit For
                End If
            End If
        Next
    End Sub

    Private Sub tvJigyosyo_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvJigyosyo.AfterSelect

        Try
            ' The old label values are saved before clearing so that, further down, the grids are
            ' cleared only when the login ID or office number has changed.
            Dim login_id As String = Me.lblLoginID.Text
            Dim jigyosho_bango As String = Me.lblJigyoshoBango.Text

            lblLoginID.Text = String.Empty
            lblJigyoshoBango.Text = String.Empty
            lblJigyoshoPasswd.Text = String.Empty

            ' Labels come from the node's depth. A level 0 node is the login ID itself; when it
            ' passes the regex test, the office number is cut out with Substring(4, 10), so for a
            ' 14-character ID the office number is characters 5 to 14.
            If Me.tvJigyosyo.SelectedNode.Level = 0 Then
                Me.lblLoginID.Text = Me.tvJigyosyo.SelectedNode.Text
                If Regex.IsMatch(Me.lblLoginID.Text, "^\KJ", RegexOptions.ECMAScript) Then
                    Me.lblJigyoshoBango.Text = Me.lblLoginID.Text.Substring(4, 10)
                End If
            ElseIf Me.tvJigyosyo.SelectedNode.Level = 1 Then
                ' At level 1, a "送信箱" node cuts its office number from the parent's text in the
                ' same way, and any other level-1 node is itself the office number.
                If Me.tvJigyosyo.SelectedNode.Text.Equals("送信箱") Then
                    Me.lblLoginID.Text = Me.tvJigyosyo.SelectedNode.Parent.Text
                    Me.lblJigyoshoBango.Text = Me.tvJigyosyo.SelectedNode.Parent.Text.Substring(4, 10)
                Else
                    Me.lblLoginID.Text = Me.tvJigyosyo.SelectedNode.Parent.Text
                    Me.lblJigyoshoBango.Text = Me.tvJigyosyo.SelectedNode.Text
                End If
            ElseIf Me.tvJigyosyo.SelectedNode.Level = 2 Then
                ' At level 2 the roles swap: a "送信箱" node's parent is the office number node,
                ' while other level-2 nodes take both the login ID and the office number from the
                ' root's text.
                If Me.tvJigyosyo.SelectedNode.Text.Equals("送信箱") Then
                    Me.lblLoginID.Text = Me.tvJigyosyo.SelectedNode.Parent.Parent.Text
                    Me.lblJigyoshoBango.Text = Me.tvJigyosyo.SelectedNode.Parent.Text
                Else
                    Me.lblLoginID.Text = Me.tvJigyosyo.SelectedNode.Parent.Parent.Text
                    Me.lblJigyoshoBango.Text = Me.tvJigyosyo.SelectedNode.Parent.Parent.Text.Substring(4, 10)
                End If
            ElseIf Me.tvJigyosyo.SelectedNode.Level = 3 Then
                ' Level 3 nodes sit under an office number node, which is their grandparent; the
                ' root above that gives the login ID.
                Me.lblLoginID.Text = Me.tvJigyosyo.SelectedNode.Parent.Parent.Parent.Text
                Me.lblJigyoshoBango.Text = Me.tvJigyosyo.SelectedNode.Parent.Parent.Text
            End If

            ' パスワードを取得して表示
            If Not String.IsNullOrEmpty(lblLoginID.Text) Then
                If DT_MUSERS.Rows.Count > 0 Then
                    ' Single quotes are doubled so the login ID can be placed inside the quoted
                    ' DataTable.Select filter; the third column of the first matching row fills
                    ' the password label.
                    Dim dr() As DataRow = DT_MUSERS.Select(String.Format("user_id='{0}'", lblLoginID.Text.Trim().Replace("'", "''")))
                    lblJigyoshoPasswd.Text = dr(0)(2)
                    If Not String.IsNullOrEmpty(Me.lblJigyoshoPasswd.Text) Then
                    End If
                End If
            End If

            If e.Node.Level = 0 Then
            End If

            ' ボタンの有効化/無効化を切り替える
            pblEnableHantei()

            ' Comparing with the saved labels keeps the grids when the user moves between nodes of
            ' the same login and office.
            If Not Me.lblLoginID.Text.Equals(login_id) Or Not Me.lblJigyoshoBango.Text.Equals(jigyosho_bango) Then

                ' DataGridのクリア
                Me.dgvSendWaitList.Rows.Clear()
                Me.dgvReacheList.Rows.Clear()

            End If

            ' データのロード
            If e.Node.Text.Equals("送信処理") Then
                dispTab1()
            ElseIf e.Node.Text.Equals("送信結果") Then
                dispTab2()
            Else
                ' 初期値
                dispTab1()

            End If

            ' WebBrowserのクリア

            Me.WebBrowser1.Navigate("")

        Catch expt As Exception
            Call ErrorDialogOpen(expt, "")
        End Try

    End Sub

    Private Sub tvJigyosyo_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles tvJigyosyo.AfterExpand

        ' With no selected node the handler does nothing.
        If Me.tvJigyosyo.SelectedNode Is Nothing Then Exit Sub

        ' Expanding a root works like an accordion: every other root collapses, the combo box is
        ' set to this root's text, and this root becomes the selected node.
        If e.Node.Level = 0 Then
            ' 展開したノード以外の第1階層を閉じる


            For Each item In GetAllNodes(tvJigyosyo.Nodes)
                If item.Level = 0 Then
                    If Not item.Text = e.Node.Text Then
                        item.Collapse()
                    End If
                End If

            Next
            ' 法人コンボボックス
            Me.cmbJigyosyoCd.SelectedItem = e.Node.Text

            ' 法人が選択された場合、ログインIDも選択し展開する
            If Regex.IsMatch(e.Node.Text, "^\HD", RegexOptions.ECMAScript) Then
                ' Children of roots that pass the HD regex are collapsed, so login IDs open one at
                ' a time through the level-1 branch below; other roots open fully.
                For Each item In e.Node.Nodes
                    item.Collapse()
                Next
            Else
                e.Node.ExpandAll()
            End If
            Me.tvJigyosyo.SelectedNode = e.Node

            Me.WebBrowser1.Navigate("")
        ElseIf e.Node.Level = 1 Then
            ' ログインID展開
            ' ログインIDが選択された場合、事業所ID/事業所メールも選択し展開する
            If Regex.IsMatch(e.Node.Parent.Text, "^\HD", RegexOptions.ECMAScript) Then
                ' Under such a root, opening one login ID collapses the other login IDs beside it
                ' and expands the chosen one down to its leaves.
                For Each item In GetAllNodes(e.Node.Parent.Nodes)
                    If item.Level = 1 Then
                        If Not item.Text = e.Node.Text Then
                            item.Collapse()
                        End If
                    End If

                Next
                e.Node.ExpandAll()
            End If

        End If

    End Sub

    Private Sub tabCtrl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabPageCtrl.SelectedIndexChanged
        Try

            ' The labels filled by AfterSelect decide whether the new tab's panel is enabled; an
            ' empty login ID or office number leaves it disabled.
            Dim strLoginID = Me.lblLoginID.Text
            Dim strJigyoshoBango = Me.lblJigyoshoBango.Text
            Dim idx As Integer = Me.TabPageCtrl.SelectedIndex
            Dim flgEnableCtrl As Boolean = True

            If String.IsNullOrEmpty(strLoginID) Or String.IsNullOrEmpty(strJigyoshoBango) Then
                flgEnableCtrl = False
            End If

            ' 検索用フラグ初期化
            Me.FindLoginIdFlg = False
            ' Both search flags are cleared before findNodeLoginIdJigyoshoBango runs, because
            ' findRecursive resets them only on a hit, and a search that found nothing would leave
            ' them set.
            Me.FindJigyoshoBangoFlg = False

            ' タブインデックスによる処理分け
            Select Case idx
                ' Tabs 0 and 1 select the matching 送信処理 or 送信結果 node under the current login and
                ' office, which runs AfterSelect and loads that tab's grid. The PDF and browser
                ' buttons stay off on the send tab.
                Case 0
                    ' 送信状況をリロード
                    findNodeLoginIdJigyoshoBango(Me.tvJigyosyo, strLoginID, strJigyoshoBango, "送信処理")
                    ' 送信処理系画面
                    '移動のみ
                    pnlSend.Enabled = flgEnableCtrl

                    btnOutPDF.Enabled = False
                    btnBrowser.Enabled = False
                Case 1
                    findNodeLoginIdJigyoshoBango(Me.tvJigyosyo, strLoginID, strJigyoshoBango, "送信結果")
                    ' 送信結果
                    '移動のみ
                    pnlKekka.Enabled = flgEnableCtrl
                    btnOutPDF.Enabled = True
                    btnBrowser.Enabled = True

                ' Tab 2 does not use the tree; its list is cleared and filled again by
                ' API_GetTuuchiBunshoList each time the tab is shown.
                Case 2
                    pnlTuuchiBunsho.Enabled = flgEnableCtrl
                    btnOutPDF.Enabled = True
                    btnBrowser.Enabled = True
                    dgvTuuchiList.Rows.Clear()
                    API_GetTuuchiBunshoList()
                Case Else

            End Select
            MyLogger.Info("[tabCtrl_SelectedIndexChanged] tab_index:" & idx.ToString)

            ' The preview is emptied on every tab change, including for indexes that no case
            ' handles.
            WebBrowser1.DocumentText = String.Empty

        Catch expt As Exception
            Call ErrorDialogOpen(expt, "")
        End Try

    End Sub

    ''' <summary>
    ''' Searches depth first, visiting each node before its children. A node counts as a match only
    ''' when its text equals findText and both flags are already set, either by this node or by
    ''' nodes visited earlier, such as the login ID root and the office number node above it. On a
    ''' hit it selects the node, clears the flags and returns True up the chain. When nothing
    ''' matches, the function ends without Return and so gives False.
    ''' </summary>
    Private Function findRecursive(ByVal n As TreeNode, ByVal login_id As String, ByVal jigyosho_bango As String, ByVal findText As String) As Boolean

        If n.Text.Equals(login_id) Then
            Me.FindLoginIdFlg = True
        End If
        If n.Text.Equals(jigyosho_bango) Then
            Me.FindJigyoshoBangoFlg = True
        End If


        If n.Text.Equals(findText) And Me.FindLoginIdFlg And Me.FindJigyoshoBangoFlg Then

            Me.tvJigyosyo.SelectedNode = n
            Me.tvJigyosyo.Focus()
            Me.FindLoginIdFlg = False
            Me.FindJigyoshoBangoFlg = False
            Return (True)
        Else
            For Each childNode As TreeNode In n.Nodes
                If findRecursive(childNode, login_id, jigyosho_bango, findText) Then
                    Return (True)
                End If
            Next
        End If

    End Function
    ''' <summary>
    ''' For login IDs that pass the regex test, the office flag is set in advance, so on the way
    ''' down only the login ID node and findText must be met. Roots are searched in order, stopping
    ''' at the first hit.
    ''' </summary>
    Private Sub findNodeLoginIdJigyoshoBango(ByVal aTreeView As TreeView, ByVal login_id As String, ByVal jigyosho_bango As String, ByVal findText As String)

        '事業所IDが存在しない場合、検索処理なし
        If Regex.IsMatch(Me.lblLoginID.Text, "^\KJ", RegexOptions.ECMAScript) Then
            Me.FindJigyoshoBangoFlg = True
        End If

        Dim firstNode As TreeNode


        For Each firstNode In aTreeView.Nodes
            If findRecursive(firstNode, login_id, jigyosho_bango, findText) Then Exit For
        Next

    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            ' Closing must be confirmed first, and No is the default button.
            Dim result As DialogResult = MessageBox.Show("WebQKANクラウド版伝送ソフトを終了してもよろしいですか？",
                                                          "確認",
                                                          MessageBoxButtons.YesNo,
                                                          MessageBoxIcon.Question,
                                                          MessageBoxDefaultButton.Button2)

            ' On Yes, the SQLite connection is closed before the close reason is logged; on No,
            ' Cancel keeps the form open. The None case and the Else case log the same text.
            If (result = DialogResult.Yes) Then
                clsSQLite.ConnectionClose()

                Select Case (e.CloseReason)
                    Case CloseReason.ApplicationExitCall
                        MyLogger.Info("システム終了:Application.Exitによる終了")
                    Case CloseReason.FormOwnerClosing
                        MyLogger.Info("システム終了:FormOwnerClosingによる終了")
                    Case CloseReason.MdiFormClosing
                        MyLogger.Info("システム終了:親フォーム終了")
                    Case CloseReason.TaskManagerClosing
                        MyLogger.Info("システム終了:タスクマネージャによる終了")
                    Case CloseReason.UserClosing
                        MyLogger.Info("システム終了:ユーザーインターフェイスによる終了")
                    Case CloseReason.WindowsShutDown
                        MyLogger.Info("システム終了:OSのシャットダウンによる終了")
                    Case CloseReason.None
                        MyLogger.Info("システム終了:未知の理由によるクローズ")
                    Case Else
                        MyLogger.Info("システム終了:未知の理由によるクローズ")
                End Select
            ElseIf result = Windows.Forms.DialogResult.No Then

                ' 終了しない
                e.Cancel = True

            End If

        Catch expt As System.Exception
            Call ErrorDialogOpen(expt, "")
        End Try

    End Sub

    Private Sub btnNewSendWait_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNewSendWait.Click

        MyLogger.Info("[btnNewSendWait_Click] START")
        Try

            ' The dialog starts in DIRECTORY_PATH whether or not that folder exists; the existence
            ' check changes only the log message.
            Using OFD As New OpenFileDialog
                If System.IO.Directory.Exists(frmMain.DIRECTORY_PATH) = False Then
                    MyLogger.Info(frmMain.DIRECTORY_PATH & "は存在しないためC:\を使用します")
                Else
                    MyLogger.Info(frmMain.DIRECTORY_PATH & "を開きます")
                End If
                OFD.FileName = ""
                OFD.InitialDirectory = frmMain.DIRECTORY_PATH
                OFD.Filter = "CSVファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*"
                OFD.FilterIndex = 1
                OFD.Title = "開くファイルを選択してください"
                OFD.RestoreDirectory = True
                OFD.CheckFileExists = True
                OFD.CheckPathExists = True
                ' Several files can be picked at once. Each is added to the send-wait list, the
                ' folder of the last one becomes DIRECTORY_PATH for the next dialog, and dispTab1
                ' runs once after all are added.
                OFD.Multiselect = True
                If OFD.ShowDialog() = DialogResult.OK Then
                    For Each filename As String In OFD.FileNames
                        dgvSendWaitListAdd(filename)
                        frmMain.DIRECTORY_PATH = Path.GetDirectoryName(filename)
                    Next
                    dispTab1()
                End If
            End Using
        Catch expt As Exception
            Call ErrorDialogOpen(expt, "")
        End Try
        MyLogger.Info("[btnNewSendWait_Click] END")
    End Sub

    Private Sub btnNewSendExe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNewSendExe.Click

        MyLogger.Info("[btnNewSendExe_Click] START")

        Try
            ' An empty list stops the send here with an error message.
            If Me.dgvSendWaitList.Rows.Count = 0 Then
                System.Windows.Forms.MessageBox.Show("送信ファイルを追加してください。",
                                                  "注意", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' The cursor is set back in Finally, so it returns to the arrow even when sending
            ' throws.
            Cursor.Current = Cursors.WaitCursor

            ' 印影郵送依頼分の送信
            If Me.API_SendShomeiJoho() Then
                ' The status text changes only when API_SendShomeiJoho returns True.
                ToolStripStatusLabel1.Text = "送信処理が終了しました。"
            End If

        Catch expt As Exception
            Call ErrorDialogOpen(expt, "")
        Finally
            Cursor.Current = Cursors.Arrow
        End Try

        MyLogger.Info("[btnNewSendExe_Click] END")
    End Sub

    ''' <summary>
    ''' Only file drops are accepted; setting the Copy effect is what lets DragDrop fire for them.
    ''' </summary>
    Private Sub dgvSendWaitList_DragEnter(sender As Object, e As DragEventArgs) Handles dgvSendWaitList.DragEnter

        ' ドロップされるコントロールの様式を定める
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' ファイルであれば使用
            e.Effect = DragDropEffects.Copy
        Else
            ' ファイル以外は使用せず
            e.Effect = DragDropEffects.None
        End If


    End Sub

    Private Sub dgvSendWaitList_DragDrop(sender As Object, e As DragEventArgs) Handles dgvSendWaitList.DragDrop
        Try
            ' Each dropped path goes to dgvSendWaitListAdd in order; unlike the file dialog, this
            ' route neither calls dispTab1 nor changes DIRECTORY_PATH.
            Dim stArrayData As String() = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

            Dim i As Integer
            For i = 0 To stArrayData.Length - 1
                dgvSendWaitListAdd(stArrayData(i))
            Next

            ToolStripStatusLabel1.Text = "送信する場合は「送信実行」ボタンをクリックして下さい。"
        Catch expt As Exception
            Call ErrorDialogOpen(expt, "")
        End Try

    End Sub

    ''' <summary>
    ''' 送信待ち一覧-行選択列のdel列のクリック処理
    ''' 削除ボタンクリックで選択行を削除する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvSendWaitList_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSendWaitList.CellContentClick

        MyLogger.Info("[dgvSendWaitList_CellContentClick] START")
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)

        ' A click in a del cell removes every selected row, not just the clicked one, while header
        ' clicks (row -1) and other columns are ignored. The new-row placeholder is skipped
        ' because DataGridView does not allow removing it.
        If e.RowIndex >= 0 AndAlso dgv.Columns(e.ColumnIndex).Name.Equals("del") Then

            For Each dgvr In Me.dgvSendWaitList.SelectedRows
                If Not dgvr.IsNewRow Then
                    Me.dgvSendWaitList.Rows.Remove(dgvr)
                End If
            Next

        End If

        ' The status prompt is cleared once the list is empty.
        If Me.dgvSendWaitList.Rows.Count = 0 Then
            Me.ToolStripStatusLabel1.Text = String.Empty
        End If
        MyLogger.Info("[dgvSendWaitList_CellContentClick] END")


    End Sub


    ''' <summary>
    ''' The Handles clause wires the two year links, and each moves the period by one month:
    ''' flgIncDec is +1 or -1 and is passed to AddMonths. The combos are read as year/month/01 with
    ''' the invariant culture, so January minus one gives December of the year before, and December
    ''' plus one gives January of the next year.
    ''' </summary>
    Private Sub linkMonthMove(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkKekkaPreY.LinkClicked, linkKekkaNextY.LinkClicked
        Try

            Dim targetYMD As String = String.Empty

            Dim flgIncDec As Integer = 1

            Dim dtTargetYMD As DateTime

            Dim ll As LinkLabel = CType(sender, LinkLabel)

            Dim cmbTargetY As ComboBox = Nothing
            Dim cmbTargetM As ComboBox = Nothing

            Select Case ll.Name
                Case "linkKekkaNextY"
                    cmbTargetY = Me.cmbKekkaTargetY
                    cmbTargetM = Me.cmbKekkaTargetM
                    flgIncDec = 1
                Case "linkKekkaNextM"
                    cmbTargetY = Me.cmbKekkaTargetY
                    cmbTargetM = Me.cmbKekkaTargetM
                    flgIncDec = 1
                Case "linkKekkaPreY"
                    cmbTargetY = Me.cmbKekkaTargetY
                    cmbTargetM = Me.cmbKekkaTargetM
                    flgIncDec = -1
                Case "linkKekkaPreM"
                    cmbTargetY = Me.cmbKekkaTargetY
                    cmbTargetM = Me.cmbKekkaTargetM
                    flgIncDec = -1
            End Select

            If (Not cmbTargetY Is Nothing Or Not cmbTargetM Is Nothing) Then
                targetYMD = String.Format("{0}/{1}/01", cmbTargetY.Text, cmbTargetM.Text)
                MyLogger.Info("[linkMonthMove] ymd:  " + targetYMD)
                ' ParseExact needs a four-digit year and a two-digit month such as 01; any other
                ' combo text throws, and the error goes to ErrorDialogOpen.
                dtTargetYMD = DateTime.ParseExact(targetYMD, "yyyy/MM/dd", DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None)
                MyLogger.Info("[linkMonthMove] dtYmd:  " & dtTargetYMD)
                cmbTargetY.Text = dtTargetYMD.AddMonths(flgIncDec).ToString("yyyy", DateTimeFormatInfo.InvariantInfo)
                cmbTargetM.Text = dtTargetYMD.AddMonths(flgIncDec).ToString("MM", DateTimeFormatInfo.InvariantInfo)

                MyLogger.Info("[linkMonthMove] cmbTargetY:  " + cmbTargetY.Text)
                MyLogger.Info("[linkMonthMove] cmbTargetM:  " + cmbTargetM.Text)

                Me.ToolStripStatusLabel1.Text = "「対象年月」を変更したら「一覧更新ボタン」をクリックしてデータを更新してください。"
                'WebBrowserをクリア
                Me.WebBrowser1.DocumentText = String.Empty
                ' PerformClick runs btnUpdateKekkaList_Click at once, so the list reloads for the
                ' new month.
                Me.btnUpdateKekkaList.PerformClick()

            End If


        Catch expt As Exception
            Call ErrorDialogOpen(expt, "")
        End Try
    End Sub

    Private Sub dgvReacheList_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvReacheList.CellClick

        MyLogger.Info("[dgvReacheList_CellClick] START")

        Try

            ' A click clears the preview and passes the raw row index to
            ' dgvReacheListSelectedChange; a header click passes -1.
            Dim dgv As DataGridView = DirectCast(sender, DataGridView)
            Dim rowIndex As Integer = e.RowIndex

            '**PDFのプレビュー値*************************************
            'WebBrowserをクリア
            Me.WebBrowser1.DocumentText = String.Empty

            '選択行の入れ替え処理
            dgvReacheListSelectedChange(rowIndex)


        Catch expt As Exception
            Call ErrorDialogOpen(expt, "")
        End Try

        MyLogger.Info("[dgvReacheList_CellClick] END")

    End Sub
    Private Sub dgvReacheList_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvReacheList.SelectionChanged

        MyLogger.Info("[dgvReacheList_CellClick] START")

        Try

            Dim dgv As DataGridView = DirectCast(sender, DataGridView)
            Dim rowIndex As Integer

            ' When no row is selected the handler returns before touching the preview; otherwise
            ' it uses the row of the first selected cell.
            If Me.dgvReacheList.SelectedRows.Count = 0 Then
                Exit Sub
            Else
                rowIndex = Me.dgvReacheList.SelectedCells(0).RowIndex
            End If

            '**PDFのプレビュー値*************************************
            'WebBrowserをクリア
            Me.WebBrowser1.DocumentText = String.Empty

            '選択行の入れ替え処理
            dgvReacheListSelectedChange(rowIndex)


        Catch expt As Exception
            Call ErrorDialogOpen(expt, "")
        End Try

        MyLogger.Info("[dgvReacheList_CellClick] END")

    End Sub
    Private Sub dgvReacheList_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvReacheList.CellContentClick

        MyLogger.Info("[dgvReacheList_CellContentClick] START")

        Try
            Dim dgv As DataGridView = DirectCast(sender, DataGridView)
            Dim rowIndex As Integer

            rowIndex = e.RowIndex

            ' Header clicks are ignored. The reach number is read from the reach_num column by
            ' name, but the cancel reach number is read from column index 9, so changing the
            ' grid's column order changes which value is read here.
            If (rowIndex = -1) Then Exit Sub

            ' totatsuBangoの取得
            Dim totatsuBango As String = Convert.ToString(Me.dgvReacheList.Rows(rowIndex).Cells("reach_num").Value)
            Dim torikeshiTotatsuBango As String = dgv.Rows(rowIndex).Cells(9).Value '「取消結果」ボタンの取消到達番号
            MyLogger.Info(String.Format("totatsuBango:{0}, torikeshiTotatsuBango:{1}", totatsuBango, torikeshiTotatsuBango))


            ' 取消依頼ボタン押下時
            Dim basic_status_code As String = Convert.ToString(Me.dgvReacheList.Rows(rowIndex).Cells("basic_status_code").Value)
            Dim basic_status_name As String = Convert.ToString(Me.dgvReacheList.Rows(rowIndex).Cells("basic_status_name").Value)
            ' A cancel request goes out only when the first status code is one of the five listed
            ' codes and the second status code equals 0. The cell value is compared with the
            ' number 0, so VB converts it first: with basic_status_code 5C02 and sub_status_code
            ' "0" the request is sent, while 5C06, or a non-zero second code, shows an error and
            ' stops.
            If dgv.Columns(e.ColumnIndex).Name.Equals("cancel_request") Then
                Dim allowedStatus() As String = New String() {"5C01", "5C02", "5C03", "5C04", "5C05"}
                MyLogger.Info(String.Format("[取消依頼] basic_status_code:{0}", basic_status_code))
                If Array.IndexOf(allowedStatus, basic_status_code) = -1 Then
                    System.Windows.Forms.MessageBox.Show("対象レコードの状態が、「状態１：" + basic_status_name + "」のため、取消依頼はできません。", "エラー", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    Exit Sub
                End If
                Dim sub_status_code As String = Me.dgvReacheList.Rows(rowIndex).Cells("sub_status_code").Value
                Dim sub_status_name As String = Me.dgvReacheList.Rows(rowIndex).Cells("sub_status_name").Value
                If (sub_status_code <> 0) Then
                    System.Windows.Forms.MessageBox.Show("対象レコードの状態が、「状態２：" + sub_status_name + "」のため、取消依頼はできません。", "エラー", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    Exit Sub
                End If
                ' The row index is passed along with the reach number. On success the grid is
                ' emptied and API_GetShomeiStatus is called to fill it again.
                Dim isSuccess = Me.API_CancelShomeiSoshin(totatsuBango, rowIndex)
                If (isSuccess) Then
                    Me.dgvReacheList.Rows.Clear()
                    Me.API_GetShomeiStatus()
                    ToolStripStatusLabel1.Text = "取消依頼を送信しました。"
                    MyLogger.Info("取消依頼を送信しました。")
                ElseIf (isSuccess = False) Then
                    ToolStripStatusLabel1.Text = "取消依頼中にエラーが発生しました。"
                    MyLogger.Info("取消依頼中にエラーが発生しました。")
                End If
            End If

            ' 取消結果ボタン押下時
            If dgv.Columns(e.ColumnIndex).Name.Equals("cancel_result") Then
                ' Passes both reach numbers and the row index; this handler does not refresh
                ' anything afterwards.
                Me.API_GetShomeiSoshinTorikeshiKekka(totatsuBango, torikeshiTotatsuBango, rowIndex)
            End If

            ' 照会結果ボタン押下時
            If dgv.Columns(e.ColumnIndex).Name.Equals("examine_result") Then
                ' After the check result is fetched, the preview is redrawn for the currently
                ' selected row, which may not be the row whose button was clicked; with no
                ' selection it stops there.
                Me.API_GetShomeiSoshinTenkenKekka(totatsuBango)
                If (Me.dgvReacheList.SelectedRows.Count = 0) Then
                    Exit Sub
                Else
                    Me.WebBrowser1.DocumentText = String.Empty
                    dgvReacheListSelectedChange(Me.dgvReacheList.SelectedCells(0).RowIndex)
                End If
            End If

        Catch expt As Exception
            Call ErrorDialogOpen(expt, "")
        End Try
        MyLogger.Info("[dgvReacheList_CellContentClick] END")

    End Sub

    ' 印影送信一覧の操作
    Private Sub btnUpdateKekkaList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdateKekkaList.Click

        ' Runs both when clicked and through PerformClick from linkMonthMove; the reload itself is
        ' done by getShomeiStatus.
        MyLogger.Info("[btnUpdateKekkaList_Click] STRT")

        ' 印影送信状況の取得と更新
        getShomeiStatus()

        MyLogger.Info("[btnUpdateKekkaList_Click] END")
    End Sub

End Class
