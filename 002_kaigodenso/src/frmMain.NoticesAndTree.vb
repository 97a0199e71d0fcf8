' Fetches the list of notice documents for the selected office and month, lets the user download
' the checked ones to a chosen file, prints or opens the notice preview, and builds the startup
' state of the form: user and office tree, target year and month combos, and settings-driven tabs.
' Both the login ID label and the office number label feed every library call, and the prefecture
' number is cut from the login ID. The notice grid links the list and the download: the list fills
' it with every check box off, and the download sends only the rows the user then checked. init
' must read the settings before dispTargetYM and dispTUUCHITab, which read YearCmb and
' TsuchiBunshoTab from them.
Imports System.IO
Imports TorneLix.DensoSeikyuAPILibrary

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "SHARED"

    ''' <summary>
    ''' Asks the library for the notice list and, on success, replaces every row of dgvTuuchiList
    ''' with one row per returned entry. On a non-success result it returns False with the grid
    ''' untouched, and the error text goes only to the log, not to the user.
    ''' </summary>
    Private Function API_GetTuuchiBunshoList() As Boolean
        MyLogger.Info("[API_GetTuuchiBunshoList 通知文書一覧取得] : STRT")
        Try
            Dim errorMessage As String = String.Empty
            Dim jigyoshoBango As String = lblJigyoshoBango.Text
            ' Characters 3 and 4 of the login ID are taken as the prefecture number, so a login ID
            ' such as "AB13xxxx" gives "13"; an ID shorter than four characters makes Substring
            ' throw.
            Dim seikyusakiTodofukenBango As String = lblLoginID.Text.Substring(2, 2)

            '現在の日付を取得
            Dim DateAndTime As DateTime = DateTime.Now

            ' An empty combo text falls back to the current year or month in invariant format, so
            ' the joined value is four year digits followed by two month digits.
            Dim Year As String = If(Not String.IsNullOrEmpty(cmbKekkaTargetY.Text), cmbKekkaTargetY.Text, DateAndTime.ToString("yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo))
            ' The month combo displays its NAME column, which is zero-padded, so its Text is
            ' always two digits and matches the "MM" fallback.
            Dim Month As String = If(Not String.IsNullOrEmpty(cmbKekkaTargetM.Text), cmbKekkaTargetM.Text, DateAndTime.ToString("MM", System.Globalization.DateTimeFormatInfo.InvariantInfo))
            Dim shoriTaishoNengetsu As String = Year + Month

            If String.IsNullOrEmpty(shoriTaishoNengetsu) Then
                shoriTaishoNengetsu = Nothing
            End If

            MyLogger.Info(String.Format("jigyoshoBango:{0}, seikyusakiTodofukenBango:{1}, shoritaishoNengetsu]{2}", jigyoshoBango, seikyusakiTodofukenBango, shoriTaishoNengetsu))

            Dim userid As String = lblLoginID.Text
            Dim userIdDisableFlag As Boolean = False
            Dim silentResult As Boolean = applySilentMode()

            MyLogger.Info("[API_GetTuuchiBunshoList 通知文書一覧取得処理の呼び出し ] STR")
            Dim tsuchiBunshoResult As New ResultClass.TsuchiBunshoListResult()
            MyLogger.Info(String.Format("GetTsuchiBunshoIchiran STRT"))

            MyLogger.Info(String.Format("userID:{0}", userid))
            ' The third argument is passed as Nothing, so only the office number, prefecture,
            ' target month and user ID narrow the list.
            tsuchiBunshoResult = LogicClass.TsuchiBunshoLogic.GetTsuchiBunshoIchiran(jigyoshoBango,
                                                                       seikyusakiTodofukenBango, Nothing,
                                                                       shoriTaishoNengetsu,
                                                                       userid, userIdDisableFlag)
            MyLogger.Info(String.Format("GetTsuchiBunshoIchiran END"))
            MyLogger.Info("[API_GetTuuchiBunshoList 通知文書一覧取得処理の呼び出し ] END")
            MyLogger.Info("[API_GetTuuchiBunshoList 通知文書一覧取得の戻り値を取得します。 ] STR")
            '戻り値の結果(result)が1（成功）かをチェックする
            If tsuchiBunshoResult.result <> [Enum].Result.success Then
                errorMessage = "処理結果：" + tsuchiBunshoResult.result.ToString() + vbCrLf +
                           "メッセージID：" + tsuchiBunshoResult.messageId + vbCrLf +
                           "メッセージ：" + tsuchiBunshoResult.message

                MyLogger.Info("[通知文書一覧取得] :" + errorMessage)
                Return False
            End If
            MyLogger.Info("[API_GetTuuchiBunshoList 通知文書一覧取得の戻り値を取得します。 ] END")
            MyLogger.Info("[API_GetTuuchiBunshoList 処理結果内容の取得(結果が正常の場合)  ] STR")
            If tsuchiBunshoResult.result = [Enum].Result.success Then
                MyLogger.Info(String.Format("処理結果内容の取得(結果が正常の場合)  STRT"))

                '通知文書一覧をクリアする
                dgvTuuchiList.Rows.Clear()
                If Not tsuchiBunshoResult.tsuchiBunshoInfoList Is Nothing Then
                    MyLogger.Info("処理結果の通知文書情報リストのNothing判定:OK")
                    Dim tsuchiBunshoInfo As ResultClass.TsuchiBunshoInfo
                    For Each tsuchiBunshoInfo In tsuchiBunshoResult.tsuchiBunshoInfoList

                        Dim row As Integer = 0
                        dgvTuuchiList.Rows.Add()
                        row = dgvTuuchiList.Rows.Count - 1
                        With dgvTuuchiList.Rows(row)
                            ' Each new row starts unchecked; API_TuuchiBunsho_Download and
                            ' btnTuuchiFileDownLoad_Click_1 later read this column to find what to
                            ' fetch.
                            .Cells("shutoku_taisho").Value = False
                            .Cells("tsuchi_bunsho_no").Value = tsuchiBunshoInfo.tsuchiBunshoNo
                            .Cells("tsuchi_bunsho_name").Value = tsuchiBunshoInfo.tsuchiBunshoName
                            .Cells("shori_taisho_nengetsu").Value = tsuchiBunshoInfo.shoriTaishoNengetsu
                            .Cells("data_type").Value = tsuchiBunshoInfo.dataType
                            .Cells("jyuryo_kakunin_status_code").Value = tsuchiBunshoInfo.juryoKakuninStatusCode
                            .Cells("jyuryo_kakunin_status_name").Value = tsuchiBunshoInfo.juryoKakuninStatusName
                            .Cells("shokuin_hakkou_nichiji").Value = tsuchiBunshoInfo.shokuinHakkoNichiji
                            .Cells("jyuryou_kakunin_nichiji").Value = tsuchiBunshoInfo.juryoKakuninNichiji

                            MyLogger.Info(String.Format("shutoku_taisho:{0}, tsuchi_bunsho_no:{1}, tsuchi_bunsho_name:{2}, shori_taisho_nengetsu:{3},  data_type:{4}, jyuryo_kakunin_status_name:{6}, shokuin_hakkou_nichiji:{7}, jyuryou_kakunin_nichiji:{8}",
                                                        "False", tsuchiBunshoInfo.tsuchiBunshoNo, tsuchiBunshoInfo.tsuchiBunshoName, tsuchiBunshoInfo.shoriTaishoNengetsu, tsuchiBunshoInfo.dataType, tsuchiBunshoInfo.juryoKakuninStatusCode,
                                                        tsuchiBunshoInfo.juryoKakuninStatusName, tsuchiBunshoInfo.shokuinHakkoNichiji, tsuchiBunshoInfo.juryoKakuninNichiji))
                        End With

                    Next
                    MyLogger.Info("[API_GetTuuchiBunshoList 処理結果内容の取得(結果が正常の場合)  ] END")
                Else
                    MyLogger.Info("処理結果の通知文書情報リストのNothing判定:Nothing")
                End If
            End If


        Catch ex As Exception
            ' Rethrown unchanged; getShomeiStatus catches it and shows the error dialog.
            Throw
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Collects the numbers of the checked rows, fetches them in one call, asks where to save, and
    ''' writes the returned stream to that file. The outer Finally restores the cursor and clears
    ''' the status text on every exit, including the early False returns for a failed call or a
    ''' cancelled dialog.
    ''' </summary>
    Private Function API_TuuchiBunsho_Download() As Boolean
        MyLogger.Info("[API_TuuchiBunsho_Download 通知文書ダウンロード] : STRT")
        Try
            Dim errorMessage As String = String.Empty
            Dim jigyoshoBango As String = lblJigyoshoBango.Text
            Dim seikyusakiTodofukenBango As String = lblLoginID.Text.Substring(2, 2)
            Dim tsuchiBunshoList As New List(Of String)
            Try
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ToolStripStatusLabel1.Text = "通知文書を取得しています。しばらくお待ちください。"
                '通知文書取得対象を取得（チェックボックスがONの行）
                For Each row As DataGridViewRow In dgvTuuchiList.Rows
                    ' The grid's blank new-row placeholder is always last, so reaching it ends the
                    ' scan.
                    If row.IsNewRow Then Exit For
                    Dim checkVal As String = row.Cells("shutoku_taisho").Value
                    ' The cell holds the Boolean set when the list was filled, or the value the
                    ' user toggled, and CBool turns its string form back into True or False.
                    If CBool(checkVal) = True Then
                        tsuchiBunshoList.Add(dgvTuuchiList.Rows(row.Index).Cells("tsuchi_bunsho_no").Value.ToString())
                        MyLogger.Info(String.Format("tsuchi_bunsho_no:{0}", dgvTuuchiList.Rows(row.Index).Cells("tsuchi_bunsho_no").Value.ToString()))
                    End If
                Next
                Dim userid As String = lblLoginID.Text

                Dim userIdDisableFlag As Boolean = False
                Dim tsuchiBunshoFileResult As New ResultClass.TsuchiBunshoFileResult
                MyLogger.Info("[API_TuuchiBunsho_Download GetTsuchiBunshoFile]  STRT")
                ' All checked numbers go in one call, and the result carries one file name and one
                ' stream for all of them.
                tsuchiBunshoFileResult = LogicClass.TsuchiBunshoLogic.GetTsuchiBunshoFile(
                                                        jigyoshoBango, seikyusakiTodofukenBango,
                                                        tsuchiBunshoList,
                                                        userid, userIdDisableFlag)
                MyLogger.Info("[API_TuuchiBunsho_Download GetTsuchiBunshoFile]  END")
                MyLogger.Info("[API_TuuchiBunsho_Download 通知文書ファイルダウンロードの戻り値を取得します。]  STRT")
                '戻り値の結果(result)が1（成功）かをチェックする
                If tsuchiBunshoFileResult.result <> [Enum].Result.success Then
                    errorMessage = "処理結果：" + tsuchiBunshoFileResult.result.ToString() + vbCrLf +
                               "メッセージID：" + tsuchiBunshoFileResult.messageId + vbCrLf +
                               "メッセージ：" + tsuchiBunshoFileResult.message

                    MyLogger.Info("[通知文書一覧取得] :" + errorMessage)
                    Return False
                End If
                MyLogger.Info("[API_TuuchiBunsho_Download 通知文書ファイルダウンロードの戻り値を取得します。]  END")
                ' The dialog opens in DIRECTORY_PATH and suggests the file name the service
                ' returned; RestoreDirectory puts the process's current directory back after it
                ' closes.
                Dim sfd As New SaveFileDialog()
                If System.IO.Directory.Exists(DIRECTORY_PATH) = False Then
                    MyLogger.Info(DIRECTORY_PATH + "は存在しないためC:\を使用します")
                Else
                    MyLogger.Info(DIRECTORY_PATH + "を開きます")
                End If
                sfd.FileName = tsuchiBunshoFileResult.tsuchiBunshoFileName
                sfd.InitialDirectory = DIRECTORY_PATH
                sfd.Filter =
                    "すべてのファイル(*.*)|*.*"
                sfd.FilterIndex = 1
                sfd.Title = "保存先のファイルを選択してください"
                '初期表示のディレクトリを復元するようにする
                sfd.RestoreDirectory = True
                '既に存在するファイル名を指定したとき警告する
                'デフォルトでTrueなので指定する必要はない
                sfd.OverwritePrompt = True
                '存在しないパスが指定されたとき警告を表示する
                'デフォルトでTrueなので指定する必要はない
                sfd.CheckPathExists = True

                ' Only OK goes on to save; any other dialog result returns False and no file is
                ' written.
                If sfd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Console.WriteLine(sfd.FileName)
                Else
                    MyLogger.Info("[通知文書一覧取得] ダイアログでキャンセル:")
                    Return False
                End If

                MyLogger.Info("[通知文書保存先] :" + tsuchiBunshoFileResult.tsuchiBunshoFileName)
                'Read Documents

                Dim bytes As Byte() = Nothing
                ' Chunk size for copying the stream; because a VB array bound is the upper index,
                ' buffer gets br + 1 = 32769 elements.
                Dim br As Integer = 32768
                Dim buffer(br) As Byte
                ' Read is called until it returns 0, the end of the stream, and every chunk is
                ' appended to the memory stream, so the whole file is held in memory before
                ' anything is written.
                Using stream As IO.Stream = tsuchiBunshoFileResult.tsuchiBunshoFile
                    Using ms As MemoryStream = New MemoryStream
                        While True
                            Dim n As Integer = stream.Read(buffer, 0, buffer.Length)
                            If n > 0 Then
                                ms.Write(buffer, 0, n)
                            Else
                                Exit While
                            End If
                        End While
                        bytes = ms.ToArray
                    End Using
                End Using
                ' The append argument is False, so an existing file chosen in the dialog, after
                ' its overwrite prompt, is replaced, not extended.
                My.Computer.FileSystem.WriteAllBytes(sfd.FileName, bytes, False)


                ' The bytes are saved exactly as received; the message tells the user a separate
                ' decryption tool is needed to read them.
                MessageBox.Show(String.Format("「{0}」を保存しました。復号ツールで復号してください", tsuchiBunshoFileResult.tsuchiBunshoFileName), "情報", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                Throw
            End Try
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Arrow
            ToolStripStatusLabel1.Text = ""
        End Try
        Return True
    End Function

#End Region
    Private Sub btnTuuchiFileDownLoad_Click(sender As Object, e As EventArgs)
        MyLogger.Info("[btnTuuchiFileDownLoad_Click] STRT")

        Try
            Dim jigyoshoBango As String = lblJigyoshoBango.Text
            Dim seikyusakiTodofukenBango As String = lblLoginID.Text.Substring(2, 2)
            Dim tsuchiBunshoList As New List(Of String)

            Dim RowCnt As Integer = dgvReacheList.Rows.Count
            For RowIdx As Integer = 0 To RowCnt - 1
            Next
        Catch ex As Exception
        End Try

        MyLogger.Info("[btnTuuchiFileDownLoad_Click] END")
    End Sub
    ''' <summary>
    ''' Refreshes both result grids in order: the signature status list, then the notice list. Their
    ''' Boolean results are ignored, so a failed call shows nothing beyond the log; an exception
    ''' from either goes to the error dialog and skips every step after it.
    ''' </summary>
    Private Sub getShomeiStatus()
        MyLogger.Info("[getShomeiStatus] STRT")
        Try
            Try
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ToolStripStatusLabel1.Text = "結果を取得しています。しばらくお待ちください。"

                '署名状況一覧をクリアする
                dgvReacheList.Rows.Clear()

                API_GetShomeiStatus()
                '通知文書一覧クリア
                dgvTuuchiList.Rows.Clear()

                API_GetTuuchiBunshoList()

                ' Clearing the current cell and the preview text leaves no notice selected, so
                ' btnOutPDF_Click finds nothing to print until a notice is shown again.
                dgvReacheList.CurrentCell = Nothing
                WebBrowser1.DocumentText = String.Empty
            Catch ex As Exception
                ErrDialog.ErrorDialogOpen(ex, "")
            End Try
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Arrow
        End Try
        MyLogger.Info("[getShomeiStatus] END")
    End Sub
    ''' <summary>
    ''' Shows FrmPrint and turns its dialog result into a print action on WebBrowser1; with nothing
    ''' to print it only shows a notice.
    ''' </summary>
    Private Sub btnOutPDF_Click(sender As Object, e As EventArgs) Handles btnOutPDF.Click
        MyLogger.Info("[btnOutPDF_Click] STRT")
        Try
            ' Relies on DocumentText being empty when no notice is shown; getShomeiStatus clears
            ' it for this reason.
            ' A browser without a page engine (Mono's) has no Document and keeps no DocumentText:
            ' there the saved preview is what is shown.
            If If(WebBrowser1.Document Is Nothing, Not File.Exists(WORK_TUUCHI_HTML_PATH), String.IsNullOrEmpty(WebBrowser1.DocumentText.Trim())) Then
                MessageBox.Show("印刷できる対象がありません",
                                "確認", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                Dim printForm As New FrmPrint
                ' FrmPrint must close with Yes for preview, Retry for the print dialog and OK for
                ' printing at once. Any other result, such as Cancel, does nothing.
                Dim prev As DialogResult = printForm.ShowDialog()
                If prev = DialogResult.Yes Then 'プレビュー
                    WebBrowser1.ShowPrintPreviewDialog()
                ElseIf prev = DialogResult.Retry Then 'プリント
                    WebBrowser1.ShowPrintDialog()
                ElseIf prev = DialogResult.OK Then '即時印刷
                    WebBrowser1.Print()
                    MessageBox.Show("印刷しました",
                                    "確認", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If
            End If
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
        MyLogger.Info("[btnOutPDF_Click] END")
    End Sub

    Private Sub btnBrowser_Click(sender As Object, e As EventArgs) Handles btnBrowser.Click
        MyLogger.Info("[btnOutPDF_Click] STRT")
        Try
            If File.Exists(WORK_TUUCHI_HTML_PATH) Then
                Dim Path As String = "file://" + WORK_TUUCHI_HTML_PATH
                System.Diagnostics.Process.Start(Path)
            Else
                MessageBox.Show("表示するデータが存在しません")
                MyLogger.Info("[ファイルが存在しません]" + WORK_TUUCHI_HTML_PATH)
            End If
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
        MyLogger.Info("[btnOutPDF_Click] END")
    End Sub

    ''' <summary>
    ''' Counts the checked rows first so the download starts only when there is at least one. The
    ''' Boolean result of API_TuuchiBunsho_Download is not checked: a failed call or a cancelled
    ''' dialog only shows up in the log.
    ''' </summary>
    Private Sub btnTuuchiFileDownLoad_Click_1(sender As Object, e As EventArgs) Handles btnTuuchiFileDownLoad.Click
        MyLogger.Info("[btnTuuchiFileDownLoad_Click_1] START")
        Try
            Try
                Dim checkedCount As Integer = 0
                '取得対象のチェック数を数える
                For Each row As DataGridViewRow In dgvTuuchiList.Rows
                    If Not row.IsNewRow Then
                        Dim checkVal As String = row.Cells("shutoku_taisho").Value
                        If CBool(checkVal) Then
                            checkedCount += 1
                        End If
                    End If
                Next
                If checkedCount = 0 Then
                    MessageBox.Show("「取得対象」チェックボックスを1つ以上選択してください。",
                                    "注意", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    ' Returning here still runs the Finally, so the cursor is reset even though it
                    ' was never changed.
                    Return
                End If
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                API_TuuchiBunsho_Download()
            Catch ex As Exception
                ErrDialog.ErrorDialogOpen(ex, "")
            End Try
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Arrow
        End Try
        MyLogger.Info("[btnTuuchiFileDownLoad_Click_1] END")
    End Sub

    ''' <summary>
    ''' Prepares the form at startup. The order matters: the settings read must come before
    ''' makeTree, dispTargetYM and dispTUUCHITab, since the last two read ClsPropetySetting. The
    ''' first exception stops the remaining steps, including the cleanup of temporary notice, send
    ''' HTML and log files, and shows the error dialog.
    ''' </summary>
    Private Sub init()
        Try
            lblLoginID.Text = String.Empty
            lblJigyoshoBango.Text = String.Empty
            lblJigyoshoPasswd.Text = String.Empty
            ClsPropetySetting = XMLRead.readSettingXML()
            makeTree()
            dispTargetYM()
            ToolStripStatusLabel1.Text = String.Empty
            dispTUUCHITab()
            setProxyUser()
            updateDBVer()
            deleteTempTuuchiFile()
            deleteTempDensoHTMLFile()
            deleteLogFile()
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds tvJigyosyo from the m_users and m_jigyoshos tables, both read in their sort column
    ''' order. Each user is a root node. Each of the user's offices is a child with a fixed send-box
    ''' node holding two fixed entries; a user with no offices gets the send-box node directly under
    ''' it. It then fills cmbJigyosyoCd with the root texts and selects the first user.
    ''' </summary>
    Private Sub makeTree()
        Dim userNode As TreeNode
        Dim childNode As TreeNode
        Dim sendBoxNode As TreeNode
        Try
            ' Kept in the shared DT_MUSERS table, not a local, so other parts of the form can read
            ' the loaded users.
            DT_MUSERS = clsSQLite.ExecuteQuery(String.Format("SELECT * FROM {0} ORDER BY sort", "m_users"))
            Dim dtJigyoshos As DataTable = clsSQLite.ExecuteQuery(String.Format("SELECT * FROM {0} ORDER BY sort", "m_jigyoshos"))
            For i As Integer = 0 To DT_MUSERS.Rows.Count - 1
                Dim userId As String = DT_MUSERS.Rows(i)("user_id")
                userNode = tvJigyosyo.Nodes.Add(userId)
                ' Single quotes in the ID are doubled for the DataTable filter syntax: an ID a'b
                ' becomes the filter user_id = 'a''b'.
                Dim jigyoshoRows As DataRow() = dtJigyoshos.Select(String.Format("user_id = '{0}'", userId.Replace("'", "''")))
                If jigyoshoRows.Count() > 0 Then
                    For j As Integer = 0 To jigyoshoRows.Length - 1
                        ' The office node text is the third column of the m_jigyoshos row, taken
                        ' by position, not by name.
                        childNode = userNode.Nodes.Add(jigyoshoRows(j)(2))
                        sendBoxNode = childNode.Nodes.Add("送信箱")
                        sendBoxNode.Nodes.Add("送信処理")
                        sendBoxNode.Nodes.Add("送信結果")
                    Next
                Else
                    childNode = userNode.Nodes.Add("送信箱")
                    childNode.Nodes.Add("送信処理")
                    childNode.Nodes.Add("送信結果")
                End If
            Next
            callRecursive(tvJigyosyo)
            ' GetAllNodes lists nodes depth first, so the first level-0 node found is the first
            ' user added; with no users, nothing is expanded or selected.
            For Each node As Object In GetAllNodes(tvJigyosyo.Nodes)
                If node.Level = 0 Then
                    node.expand()
                    cmbJigyosyoCd.SelectedItem = node.Text
                    Exit For
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Walks every root of the tree so PrintRecursive can add each root's text to cmbJigyosyoCd in
    ''' tree order.
    ''' </summary>
    Private Sub callRecursive(ByVal aTreeView As TreeView)
        For Each n As TreeNode In aTreeView.Nodes
            PrintRecursive(n)
        Next
    End Sub

    ''' <summary>
    ''' Recurses through the whole subtree but adds only level-0 texts, so each user is added once
    ''' and office and send-box nodes are skipped.
    ''' </summary>
    Private Sub PrintRecursive(ByVal n As TreeNode)
        If n.Level = 0 Then
            cmbJigyosyoCd.Items.Add(n.Text)
        End If
        For Each childNode As TreeNode In n.Nodes
            PrintRecursive(childNode)
        Next
    End Sub

    ''' <summary>
    ''' Returns the nodes in pre-order, each node followed by all its descendants before its next
    ''' sibling. For a user with one office that gives user, office, send box, then its two entries.
    ''' </summary>
    Private Function GetAllNodes(ByVal Nodes As TreeNodeCollection) As ArrayList
        Dim allNodes As New ArrayList()
        Dim node As TreeNode
        For Each node In Nodes
            allNodes.Add(node)
            If node.GetNodeCount(False) > 0 Then
                allNodes.AddRange(GetAllNodes(node.Nodes))
            End If
        Next
        Return allNodes
    End Function

    ''' <summary>
    ''' Fills the month and year combos used as the target month for the notice list and selects the
    ''' current month and year.
    ''' </summary>
    Private Sub dispTargetYM()
        Dim nowDate As DateTime = DateTime.Now
        Dim strToday As String = nowDate.ToString("yyyy/MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo)

        '月の選択肢
        Dim dtMonth As New DataTable()
        dtMonth.Columns.Add("ID", GetType(String))
        dtMonth.Columns.Add("NAME", GetType(String))
        Dim months(,) As String = {{"1", "01"}, {"2", "02"}, {"3", "03"}, {"4", "04"}, {"5", "05"}, {"6", "06"},
                                   {"7", "07"}, {"8", "08"}, {"9", "09"}, {"10", "10"}, {"11", "11"}, {"12", "12"}}
        Dim dtYear As DataTable
        Dim htYear As Hashtable
        Dim dvYear As DataView
        For i As Integer = 0 To months.GetLength(0) - 1
            Dim monthRow As DataRow = dtMonth.NewRow()
            monthRow("ID") = months(i, 0)
            monthRow("NAME") = months(i, 1)
            dtMonth.Rows.Add(monthRow)
        Next
        dtMonth.AcceptChanges()
        cmbKekkaTargetM.DataSource = dtMonth
        cmbKekkaTargetM.DisplayMember = "NAME"
        cmbKekkaTargetM.ValueMember = "ID"
        ' The month's ValueMember is the unpadded ID, so "MM" is turned into an integer and back:
        ' "05" becomes 5, then "5", which matches the row whose NAME is "05".
        cmbKekkaTargetM.SelectedValue = CStr(Convert.ToInt32(nowDate.ToString("MM", System.Globalization.DateTimeFormatInfo.InvariantInfo)))

        '年の選択肢
        dtYear = New DataTable()
        dtYear.Columns.Add("ID", GetType(String))
        dtYear.Columns.Add("NAME", GetType(String))
        htYear = New Hashtable()
        ' Offsets run from -(YearCmb - 1) up to 0. With YearCmb = 3 that adds the current year and
        ' the two before it; with YearCmb of 0 or less no year is added and the combo stays empty.
        For i As Integer = ClsPropetySetting.YearCmb - 1 To 0 Step -1
            Dim addYear As Integer = i * -1
            Dim strYear As String = nowDate.AddYears(addYear).ToString("yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            htYear.Add(strYear, strYear)
        Next
        For Each key As String In htYear.Keys
            Dim yearRow As DataRow = dtYear.NewRow()
            yearRow("ID") = key
            yearRow("NAME") = htYear(key)
            dtYear.Rows.Add(yearRow)
        Next
        ' Hashtable key order is not defined, so the rows are re-sorted by ID descending;
        ' four-digit year strings sort the same as their numbers, putting the newest year first.
        dvYear = New DataView(dtYear)
        dvYear.Sort = "ID DESC"
        dtYear = dvYear.ToTable()
        dtYear.AcceptChanges()
        cmbKekkaTargetY.DataSource = dtYear
        cmbKekkaTargetY.DisplayMember = "NAME"
        cmbKekkaTargetY.ValueMember = "ID"
        cmbKekkaTargetY.SelectedValue = nowDate.ToString("yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo)
    End Sub

    ''' <summary>
    ''' Switches to the first tab and sets a status hint. The hint tells the user to pick an office
    ''' in the tree until both the login ID and the office number are set, and to add send files
    ''' once they are.
    ''' </summary>
    Private Sub dispTab1()
        TabPageCtrl.SelectedTab = TabPage1
        Dim loginId As String = lblLoginID.Text
        Dim jigyoshoBango As String = lblJigyoshoBango.Text
        If String.IsNullOrEmpty(loginId) Or String.IsNullOrEmpty(jigyoshoBango) Then
            ToolStripStatusLabel1.Text = "画面左のツリーから対象の事業所を選択してください。"
        Else
            ToolStripStatusLabel1.Text = "「送信ファイル追加」ボタンをクリックしてファイルを指定するか、送信ファイルをファイルをグリッド内にドラッグしても追加できます。"
        End If
    End Sub

    ''' <summary>
    ''' Switches to the second tab and reloads the signature status grid from empty. The cursor is
    ''' restored in Finally, and any exception goes on to the caller.
    ''' </summary>
    Private Sub dispTab2()
        Try
            Try
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                TabPageCtrl.SelectedTab = TabPage2
                dgvReacheList.Rows.Clear()
                API_GetShomeiStatus()
            Catch ex As Exception
                Throw ex
            End Try
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Arrow
        End Try
    End Sub

    ''' <summary>
    ''' Removes the notice tab page when the TsuchiBunshoTab setting is off. Any exception here is
    ''' swallowed, so the tab then stays and init carries on.
    ''' </summary>
    Private Sub dispTUUCHITab()
        Try
            If Not ClsPropetySetting.TsuchiBunshoTab Then
                TabPageCtrl.TabPages.Remove(pnlTuuchiBunsho)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the root (user) node above the selected node. It returns Nothing when nothing is
    ''' selected or when the selected node is itself a root. For an entry under an office's send box
    ''' at level 3, it climbs from the send box at level 2 to the root.
    ''' </summary>
    Private Function getUserNode() As TreeNode
        If tvJigyosyo.SelectedNode IsNot Nothing Then
            If tvJigyosyo.SelectedNode.Parent Is Nothing Then
                Return Nothing
            Else
                Dim parentNode As New TreeNode()
                parentNode = tvJigyosyo.SelectedNode.Parent
                Return searchParentNode(parentNode, 0)
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Climbs Parent links until it reaches the given level. It expects n to be at that level or
    ''' deeper; with the default 0 it always ends at the tree's root for that branch.
    ''' </summary>
    Private Function searchParentNode(ByVal n As TreeNode, Optional ByVal level As Integer = 0) As TreeNode
        If n.Level = level Then
            Return n
        Else
            Return searchParentNode(n.Parent, level)
        End If
    End Function
End Class
