' A user-maintenance form that edits rows of the m_users table and the list of office numbers kept
' for each user in m_jigyoshos. Load resets the controls and binds the grid to all users ordered
' by sort; selecting a grid row copies that user and its office numbers into the edit fields. The
' register and delete buttons each run one transaction over both tables, then call dataRefresh to
' reload the grid and return the form to new-entry state. The up and down buttons change the sort
' values only in the grid's table, and btnUserRegist_Click writes that order back to the database.
' The SelectionChanged handler is detached whenever the grid is rebound or reordered, so that
' rebinding does not overwrite the edit fields, and it is attached again in a Finally block.
Imports System.Text.RegularExpressions
Imports kaigodenso.SQLiteManager

Partial Public Class frmJigyoshoSetup
    ''' <summary>
    ''' Database object taken from SQLite.GetInstance in init; every query and transaction in this
    ''' form goes through it, so init must run before any button handler touches the database.
    ''' </summary>
    Property clsSQLite As SQLite          'DB connect handle.
    ''' <summary>
    ''' Table loaded by read_init and bound to dgvUser. After movedgvRecord the grid is bound to a
    ''' sorted copy instead, so this property can then hold the order as it was before the move.
    ''' </summary>
    Property ValueMUsersDataSource As DataTable

#Region "Frame load"
    '=============================================================================
    ' 機能      :フレーム load
    '
    ' 返り値    :Nothing
    '
    ' 機能説明  :コントロールの初期化
    '
    ' 備考      :
    '=============================================================================
    Private Sub frmJigyoshoSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MyLogger.Info("[frmJigyoshoSetup_Load] START")
        ' The Handles clause has already attached dgvUser_SelectionChanged. It is detached before
        ' init, so binding the grid there cannot start dgvUser_callData, and the Finally block
        ' attaches it again even when init throws, which leaves exactly one attachment.
        Try
            '1.事業所グリッドのイベントハンドルのremove
            setRemoveHandler()
            '2.データ設定
            init()
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        Finally
            '1.事業所グリッドのイベントハンドルの追加
            setAddHandler()
        End Try
        MyLogger.Info("[frmJigyoshoSetup_Load] END")
    End Sub
#End Region

#Region "Form Shown"
    '=============================================================================
    ' 機能      :フレーム Shown
    '
    ' 返り値    :Nothing
    '
    ' 機能説明  : 初期フォーカスを設定する
    '
    ' 備考      :
    '=============================================================================
    Private Sub frmJigyoshoSetup_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        MyLogger.Info("[frmJigyoshoSetup_Shown] START")
        ' Focus is set here rather than in Load because a control cannot take focus until the form
        ' is visible.
        Try
            'フォーカスを設定する
            txtUserID.Focus()

        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
        MyLogger.Info("[frmJigyoshoSetup_Shown] END")
    End Sub
#End Region

#Region "btnNew.Click"
    '=============================================================================
    ' 機能      :btnNew.Click
    ' 
    ' 返り値    :Nothing
    '
    ' 機能説明  :btnNew.Click
    '
    ' 備考      :
    '=============================================================================
    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        MyLogger.Info("[btnNew_Click] START")
        Try
            ' Clears the fields and the office list and enables txtUserID again, which puts the
            ' form into new-entry mode; btnRegist_Click uses txtUserID.Enabled to tell a new user
            ' from an existing one.
            Me.init_controles()
            grpJigyosho.Enabled = False
            ' The button is enabled even though the ID is still empty; btnRegist_Click rejects an
            ' empty or badly formed ID on its own.
            btnRegist.Enabled = True
            txtUserID.Focus()
            statusLbl.Text = "新規に登録できます。"
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
        MyLogger.Info("[btnNew_Click] END")
    End Sub

#End Region

#Region "txtUserID.TextChanged"
    '=============================================================================
    ' 機能      :textUserID.TextChanged
    '
    ' 返り値    :Nothing
    ' 
    ' 機能説明  :ユーザidの入力チェック
    '
    ' 備考      :
    '=============================================================================
    Private Sub txtUserID_TextChanged(sender As Object, e As EventArgs) Handles txtUserID.TextChanged
        Dim result As Boolean
        Try
            ' Runs on every change of the text, including assignments in code from init_controles
            ' and dgvUser_callData, so these rules also decide the button and group state when a
            ' grid row is selected.
            If txtUserID.Text.Trim.Length = 0 Then
                btnRegist.Enabled = False
            Else
                btnRegist.Enabled = True
            End If
            ' The office-number group is enabled only while the raw text matches this pattern. The
            ' text is not trimmed first, so the test applies to the text exactly as typed.
            result = Regex.IsMatch(txtUserID.Text, "^\HD", RegexOptions.ECMAScript)
            If result Then
                grpJigyosho.Enabled = True
            Else
                grpJigyosho.Enabled = False
            End If
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub

#End Region

#Region "btnRightJigyosho_Click"
    '=============================================================================
    ' 機能      :btnRightJigyosho_Click
    ' 
    ' 返り値    :Nothing
    '
    ' 機能説明  :btnRightJigyosho_Click
    '
    ' 備考      :
    '=============================================================================
    Private Sub btnRightJigyosho_Click(sender As Object, e As EventArgs) Handles btnRightJigyosho.Click
        Dim strInputJigyosho As String
        Try
            '1.入力値チェック
            strInputJigyosho = txtJigyoshoNum.Text.Trim
            ' An empty or whitespace-only entry is rejected before the length rule, so the user
            ' gets the more specific message.
            If strInputJigyosho.Length = 0 Then
                MessageBox.Show("事業所番号に入力がありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            ElseIf strInputJigyosho.Length < txtJigyoshoNum.MaxLength Then
                MessageBox.Show("事業所番号の桁数が足りません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            ' No duplicate check is made, so a number already in the list is added again as
            ' another entry.
            listJigyosho.Items.Add(strInputJigyosho.Trim)
            txtJigyoshoNum.Text = String.Empty
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub
#End Region

#Region "btnLeftJigyosho_Click"
    '=============================================================================
    ' 機能      :btnLeftJigyosho_Click
    ' 
    ' 返り値    :Nothing
    '
    ' 機能説明  :btnLeftJigyosho_Click
    '
    ' 備考      :
    '=============================================================================
    Private Sub btnLeftJigyosho_Click(sender As Object, e As EventArgs) Handles btnLeftJigyosho.Click
        Try
            '1.listJigyoshoでアイテム選択されている場合
            If listJigyosho.SelectedIndex > -1 Then
                '1-1.編集中の文字列がある場合、確認してから上書き
                If Not String.IsNullOrEmpty(txtJigyoshoNum.Text.Trim) Then
                    Dim res As DialogResult = MessageBox.Show("編集中の事業所番号があります。上書きしてよろしいですか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
                    ' Answering No leaves both the list and the text box unchanged. The default
                    ' button is No, so pressing Enter keeps the text being edited.
                    If res = Windows.Forms.DialogResult.Yes Then
                        Dim strWork As String = listJigyosho.SelectedItem
                        listJigyosho.Items.RemoveAt(listJigyosho.SelectedIndex)
                        txtJigyoshoNum.Text = strWork
                    End If
                    '1-2.編集中の文字列がない場合、listの文字列をtextに移してリストは削除
                Else
                    Dim strWork As String = listJigyosho.SelectedItem
                    listJigyosho.Items.RemoveAt(listJigyosho.SelectedIndex)
                    txtJigyoshoNum.Text = strWork
                End If
            End If
            ' The hint is shown even when no list item was selected and nothing was moved.
            statusLbl.Text = "事業所番号の編集後は[→]ボタンをクリックして追加してください。"

        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub

#End Region

#Region "btnRegist_Click"
    '=============================================================================
    ' 機能      : btnRegist_Click
    ' 
    ' 返り値    : Nothing
    '
    ' 機能説明  : PASSWD　保存ボタンクリック処理、事業所グリッドの更新
    '
    ' 備考      :
    '=============================================================================
    Private Sub btnRegist_Click(sender As Object, e As EventArgs) Handles btnRegist.Click
        Const METHOD_NAME As String = "[btnRegist_Click]"
        Const ERR_USERID_NOTINPUTED As String = "ユーザIDを入力してください。"
        MyLogger.Info(String.Concat(METHOD_NAME, " START"))
        Try
            ' Both values are trimmed, so leading or trailing spaces never reach the checks or the
            ' database.
            Dim strInputUserID As String = txtUserID.Text.Trim
            Dim strInputPasswd As String = txtPasswd.Text.Trim
            '1.入力値チェック
            If String.IsNullOrEmpty(strInputUserID) Then
                MessageBox.Show(ERR_USERID_NOTINPUTED, "注意", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtUserID.Focus()
                Return
            End If

            ' Accepts "KJ" plus 12 letters or digits (14 characters in all) or "HD" plus 10 (12 in
            ' all). For example, HD followed by 9 characters is 11 long and is refused.
            If Not Regex.IsMatch(strInputUserID, "^KJ[a-zA-Z0-9]{12}$|^HD[a-zA-Z0-9]{10}$", RegexOptions.None) Then
                MessageBox.Show("'KJ'で始まる１４桁、または'HD'で始まる１２桁のユーザIDを設定してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtUserID.Focus()
                Return
            End If

            '2.RegistBtn初押下の場合
            If txtUserID.Enabled Then
                If m_users.checkRegistedUserId(strInputUserID, clsSQLite) Then
                    MessageBox.Show("同じユーザIDが既に登録されています。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If
            End If

            '3.チェックありかつパスワード必須
            If txtPasswd.Enabled And String.IsNullOrEmpty(strInputPasswd) Then
                MessageBox.Show("パスワードが未入力です。", "注意", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtUserID.Focus()
                Return
            End If

            '4.HD始まりの場合
            If Regex.IsMatch(strInputUserID, "^HD[a-zA-Z0-9]{10}$", RegexOptions.None) Then
                If listJigyosho.Items.Count = 0 Then
                    MessageBox.Show("代理請求する事業所が1件も登録されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtJigyoshoNum.Focus()
                    Return
                End If
            End If

            Dim res As DialogResult = MessageBox.Show("ユーザ情報、事業者情報を登録してもよろしいですか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

            If res = Windows.Forms.DialogResult.Yes Then
                ' When the save returns False the form is left as it is, so the user can correct
                ' the input and try again. An exception thrown inside the save reaches the Catch
                ' below instead.
                If jigyosho_regist() Then
                    '更新処理正常終了
                    dataRefresh()
                    MessageBox.Show("ユーザ情報を登録しました。", "情報", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If
            End If
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
        MyLogger.Info(String.Concat(METHOD_NAME, " END"))
    End Sub
#End Region

#Region "dgvUser_SelectionChanged"
    '=============================================================================
    ' 機能      :dgvUser_SelectionChanged
    ' 
    ' 返り値    :Nothing
    '
    ' 機能説明  :dgvUser_SelectionChanged
    '
    ' 備考      :
    '=============================================================================
    Private Sub dgvUser_SelectionChanged(sender As Object, e As EventArgs) Handles dgvUser.SelectionChanged
        Try
            ' Also fires when the grid is rebound, unless setRemoveHandler has detached this
            ' handler first.
            Me.dgvUser_callData()
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub

#End Region

#Region "dgvUser_Click"
    '=============================================================================
    ' 機能      :dgvUser_Click
    ' 
    ' 返り値    :Nothing
    '
    ' 機能説明  :dgvUser_Click
    '
    ' 備考      :
    '=============================================================================
    Private Sub dgvUser_Click(sender As Object, e As EventArgs) Handles dgvUser.Click
        Try
            ' A click on an empty grid is ignored; a click on the current row reloads it, which
            ' throws away unsaved edits in the fields.
            If dgvUser.RowCount > 0 Then
                Me.dgvUser_callData()
            End If
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub

#End Region

#Region "dgvUser_callData"
    '---------------------------------------------
    ' dgvUser_callData
    ' 
    ' 機能  : dgvUser_re_call
    ' 
    ' 返り値: Nothing
    ' 
    ' 機能説明: 
    ' 
    ' 備考  : 
    '---------------------------------------------
    Private Sub dgvUser_callData()
        Dim strUsersId As String
        Dim strPasswd As String
        ' The fields are cleared first, so a row with an empty user_id leaves the form blank.
        txtUserID.Text = String.Empty
        txtJigyoshoNum.Text = String.Empty
        txtJigyoshoNum.Text = String.Empty
        '1.dgvUserからを取得
        Dim cm As BindingManagerBase = dgvUser.BindingContext(dgvUser.DataSource, dgvUser.DataMember)
        ' With no rows Current cannot be read, so the method stops with the fields already
        ' cleared.
        If cm.Count = 0 Then
            Return
        End If
        Dim drv As DataRowView = cm.Current

        '2.現在行より各項目を取得
        Dim dr As DataRow = drv.Row
        strUsersId = Convert.ToString(dr("user_id"))
        strPasswd = Convert.ToString(dr("passwd"))
        '3.user_idが選択されている場合、テキストボックスにセット。登録済みなのでtxtUserID.Enabled=falseにする
        If Not String.IsNullOrEmpty(strUsersId) Then
            ' Setting the text fires txtUserID_TextChanged, which enables btnRegist and sets the
            ' office group from the ID pattern.
            txtUserID.Text = strUsersId
            ' Disabling the ID box marks edit mode for an existing user; btnRegist_Click then
            ' skips the duplicate-ID check.
            txtUserID.Enabled = False
            txtPasswd.Text = strPasswd.Trim
            ' A stored blank password unchecks the save-password box and disables the password
            ' entry; a non-blank one checks it. The Enabled assignments match what
            ' chckNonMsg_CheckedChanged also sets.
            If String.IsNullOrEmpty(strPasswd.Trim) Then
                chckNonMsg.Checked = False
                txtPasswd.Enabled = False
            Else
                chckNonMsg.Checked = True
                txtPasswd.Enabled = True
            End If
            Me.setJigyoshoInfo(strUsersId)
        End If
        ' Delete is enabled for any current row, including one whose user_id was empty.
        btnDel.Enabled = True
        statusLbl.Text = ""
    End Sub

#End Region

#Region "btnUserUp_Click"
    '=============================================================================
    ' 機能      :btnUserUp_Click
    ' 
    ' 返り値    :Nothing
    '
    ' 機能説明  :btnUserUp_Click
    '
    ' 備考      :
    '=============================================================================
    Private Sub btnUserUp_Click(sender As Object, e As EventArgs) Handles btnUserUp.Click
        ' Moving up subtracts 1 from the selected row's sort and adds 1 to the neighbour that
        ' takes its place.
        Const ADD_VALUE As Integer = -1
        Const ADD_VALUE_NEXT As Integer = 1
        Try
            If dgvUser.Rows.Count > 0 Then
                movedgvRecord(dgvUser, ADD_VALUE, ADD_VALUE_NEXT)
            End If
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub
#End Region

#Region "btnUserDown_Click"
    '=============================================================================
    ' 機能      :btnUserDown_Click
    ' 
    ' 返り値    :Nothing
    '
    ' 機能説明  :btnUserDown_Click
    '
    ' 備考      :
    '=============================================================================
    Private Sub btnUserDown_Click(sender As Object, e As EventArgs) Handles btnUserDown.Click
        ' The opposite pair from the up button: the selected row's sort gains 1 and the row below
        ' loses 1.
        Const ADD_VALUE As Integer = 1
        Const ADD_VALUE_NEXT As Integer = -1
        Try
            If dgvUser.Rows.Count > 0 Then
                movedgvRecord(dgvUser, ADD_VALUE, ADD_VALUE_NEXT)
            End If
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub
#End Region

#Region "btnJigyoshoUp_Click"
    '=============================================================================
    ' 機能      :btnJigyoshoUp_Click
    ' 
    ' 返り値    :Nothing
    '
    ' 機能説明  :btnJigyoshoUp_Click
    '
    ' 備考      :
    '=============================================================================
    Private Sub btnJigyoshoUp_Click(sender As Object, e As EventArgs) Handles btnJigyoshoUp.Click
        Const ADD_VALUE As Integer = -1
        Try
            ' With no selection SelectedItem is Nothing, which Visual Basic compares as equal to
            ' an empty string, so nothing happens.
            If Me.listJigyosho.SelectedItem <> "" Then
                Dim intNowPos As Integer = Me.listJigyosho.SelectedIndex

                ' The first item cannot move up, so the list is left as it is.
                If intNowPos = 0 Then
                    Return
                End If

                Dim strWork As String = Me.listJigyosho.SelectedItem
                ' Removing and inserting at index minus one swaps the item with the one above it,
                ' and selecting the new index keeps repeated clicks moving the same item.
                Me.listJigyosho.Items.RemoveAt(intNowPos)
                Me.listJigyosho.Items.Insert(intNowPos + ADD_VALUE, strWork)
                Me.listJigyosho.SelectedIndex = intNowPos + ADD_VALUE
            End If
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub

#End Region

#Region "btnJigyoshoDown_Click"
    '=============================================================================
    ' 機能      :btnJigyoshoDown_Click
    ' 
    ' 返り値    :Nothing
    '
    ' 機能説明  :btnJigyoshoDown_Click
    '
    ' 備考      :
    '=============================================================================
    Private Sub btnJigyoshoDown_Click(sender As Object, e As EventArgs) Handles btnJigyoshoDown.Click
        Const ADD_VALUE As Integer = 1
        Try
            If Me.listJigyosho.SelectedItem <> "" Then
                Dim intNowPos As Integer = Me.listJigyosho.SelectedIndex

                ' The last item cannot move down.
                If intNowPos = Me.listJigyosho.Items.Count - 1 Then
                    Return
                End If

                Dim strWork As String = Me.listJigyosho.SelectedItem
                Me.listJigyosho.Items.RemoveAt(intNowPos)
                Me.listJigyosho.Items.Insert(intNowPos + ADD_VALUE, strWork)
                Me.listJigyosho.SelectedIndex = intNowPos + ADD_VALUE
            End If

        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub

#End Region

#Region "movedgvRecord"
    '---------------------------------------------
    ' movedgvRecord
    ' 
    ' 機能  : movedgvRecord
    ' 
    ' 返り値: Nothing
    ' 
    ' 機能説明: 
    ' 
    ' 備考  : 
    '---------------------------------------------
    Private Sub movedgvRecord(dgv As DataGridView, sortDelta As Integer, neighbourSortDelta As Integer)
        Try
            ' Detached while the grid is rebound so that dgvUser_callData does not run for each
            ' intermediate selection; the Finally block attaches it again, including after the
            ' early returns.
            setRemoveHandler()
            'レコードの移動元位置、移動先位置を特定する
            Dim cm As BindingManagerBase = dgv.BindingContext(dgvUser.DataSource, dgvUser.DataMember)
            '現在行をDataRowViewとして取得
            Dim drv As DataRowView = cm.Current

            'DataRow型まで降ろしてみる
            Dim dr As DataRow = drv.Row
            If dgv.RowCount = 0 Then
                Return
            End If

            '移動元レコードを取得
            Dim intnowpos As Integer = cm.Position
            ' Sort value of the row being moved, read before the position changes.
            Dim intNoSort As Integer = Convert.ToInt32(dr("sort"))

            '移動先レコードレコードを取得
            cm.Position = cm.Position + sortDelta
            ' The binding manager keeps Position inside 0 to Count minus 1, so a move past the
            ' first or last row leaves the position unchanged.
            Dim intNxtPos As Integer = cm.Position
            Console.WriteLine(String.Format("nowpos:{0},nextpost:{1}", intnowpos, intNxtPos))

            ' Equal positions mean the row was already at the top or bottom, so no sort value is
            ' changed.
            If intnowpos = intNxtPos Then
                Return
            End If

            ' Trades the two rows' sort values, assuming neighbouring sorts differ by exactly 1,
            ' as btnUserRegist_Click numbers them. Example: rows with sort 1, 2, 3 and the second
            ' selected; moving up makes it 1 and the former first row 2.
            intNoSort = intNoSort + sortDelta                    '移動元レコードのsortに移動量を加える

            dr("sort") = Convert.ToString(intNoSort)
            drv = cm.Current
            dr = drv.Row
            ' drv now refers to the neighbour row at the new position, whose sort is shifted the
            ' opposite way.
            Dim intNxtSort As Integer = Convert.ToInt32(dr("sort"))
            intNxtSort = intNxtSort + neighbourSortDelta                   '移動先レコードのsortに代入する
            dr("sort") = Convert.ToString(intNxtSort)

            'sort順に並べ替えたDataRow配列
            Dim sortedRows As DataRow() = dgv.DataSource.Select(Nothing, "sort ASC").Clone
            ' Rebuilds the table from rows ordered by sort and binds that new table, so the grid
            ' shows the new order with matching row positions.
            Dim sortedTable As DataTable = dgv.DataSource.Clone
            For Each row As DataRow In sortedRows
                sortedTable.ImportRow(row)
            Next
            ' The grid is now bound to the new table rather than ValueMUsersDataSource, and
            ' btnUserRegist_Click reads the order from this new binding.
            dgv.DataSource = sortedTable

            '選択行の変更
            For i As Integer = 0 To dgv.Rows.Count - 1
                ' Finds the moved row by its new sort value in the users_sort column and selects
                ' it, so repeated clicks keep moving the same user.
                Dim search As String = Convert.ToString(dgv.Rows(i).Cells("users_sort").Value)
                If search.Equals(Convert.ToString(intNoSort)) Then
                    dgv.Rows(i).Selected = True
                    dgv.Rows(i).Cells("users_user_id").Selected = True
                    Exit For
                End If
            Next
            ' Only the in-memory table has changed; the database keeps the old order until the
            ' sort-order save button is clicked.
            Me.statusLbl.Text = "並び順を反映させるには、「並び順保存」ボタンをクリックしてください。"
        Catch ex As Exception
            ' Rethrown so the button handler that called this method shows the error.
            Throw ex
        Finally
            setAddHandler()
        End Try
    End Sub

#End Region

#Region "btnDel_Click"
    '=============================================================================
    ' 機能      :btnDel_Click
    ' 
    ' 返り値    :Nothing
    '
    ' 機能説明  :btnDel_Click　ユーザ削除
    '
    ' 備考      :
    '=============================================================================
    Private Sub btnDel_Click(sender As Object, e As EventArgs) Handles btnDel.Click
        MyLogger.Info("[btnDel_Click] START")
        Try
            '1. 初期確認メッセージ
            Dim res As DialogResult = MessageBox.Show("表示しているユーザ情報と事業所情報を削除します。よろしいですか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            '2．OKの場合、削除して再表示

            If res = Windows.Forms.DialogResult.Yes Then
                ' The return value of jigyosho_delete is not checked; the grid is reloaded and the
                ' form reset whether or not the delete succeeded.
                jigyosho_delete()
                dataRefresh()
            End If

        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub

#End Region

#Region "btnUserRegist_Click"
    '=====================================================================
    ' 機能   btnUserRegist_Click
    ' 
    ' 返り値　Nothing
    ' 
    ' 機能説明　並び順テーブル登録処理
    ' 
    ' 備考
    '=====================================================================
    Private Sub btnUserRegist_Click(sender As Object, e As EventArgs) Handles btnUserRegist.Click
        MyLogger.Info("[btnUserRegist_Click] START 並び順登録")
        Dim intStart As Integer
        ' Sort values are numbered from 1 in display order. Grid rows with ids 7, 3, 5 shown in
        ' that order get sort 1, 2, 3.
        intStart = 1               '並び順開始位置

        Try
            '0.レコード件数があるかちぇっく
            If (dgvUser.DataSource.Rows.Count() > 0) Then
                '1.事業所コード更新確認
                Dim res As DialogResult = MessageBox.Show("並び順のみを登録します。よろしいですか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)

                ' Answering No, or having no rows, leaves the database untouched.
                If res = Windows.Forms.DialogResult.Yes Then
                    'トランザクション開始
                    clsSQLite.BeginTransaction()
                    ' Walks the bound table's rows, whose order matches the display after
                    ' movedgvRecord has rebuilt it.
                    For i1 As Object = 0 To dgvUser.DataSource.Rows.Count() - 1      'レコード件数繰り返し

                        '表示グリッド情報取得
                        Dim rowId As String = dgvUser.DataSource.Rows(i1).Item("id")
                        '文字列に型変換
                        Dim sortText As String = Convert.ToString(intStart)

                        ' Each row is updated by its id, so the new numbering does not depend on
                        ' the sort values currently stored.
                        Dim trySQLCommand = String.Format("UPDATE {0} SET sort = {1} WHERE id = {2}", "m_users", sortText, rowId)
                        MyLogger.Info("[SQL] " & trySQLCommand)

                        'update用sqlを実行
                        Dim execount As Integer = clsSQLite.ExecuteNonQuery(trySQLCommand)
                        Console.WriteLine(execount)
                        ' An update that changes no row, such as an id no longer in the table,
                        ' rolls back every earlier update in this loop and reports the statement.
                        If execount = 0 Then
                            'ロールバック
                            clsSQLite.Rollback()
                            'ログにエラー内容出力
                            Throw New Exception("並び順登録中にエラーが発生しました。" & trySQLCommand)
                        End If
                        '並び順開始位置をインクリメント
                        intStart = intStart + 1
                    Next
                    'トランザクション終了
                    clsSQLite.EndTransaction()
                    MessageBox.Show("並び順を登録しました。")
                End If
            End If
        Catch ex As Exception
            ' Any failure, including the exception thrown above, also rolls back here before the
            ' error is shown.
            clsSQLite.Rollback()
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
        MyLogger.Info("[btnUserRegist_Click] END")
    End Sub

#End Region

#Region "txtJigyoshoNum_Enter"
    '=============================================================================
    ' 機能      :txtJigyoshoNum_Enter
    ' 
    ' 返り値    :Nothing
    '
    ' 機能説明  :txtJigyoshoNum_Enter
    '
    ' 備考      :ステータスバーに注意喚起メッセージを表示
    '=============================================================================
    Private Sub txtJigyoshoNum_Enter(sender As Object, e As EventArgs) Handles txtJigyoshoNum.Enter
        Me.statusLbl.Text = "事業所番号の編集後は[→]ボタンをクリックして追加してください。"
    End Sub

#End Region

#Region "chckNonMsg_CheckedChanged"
    '-----------------------------------------------------------------------
    'chckNonMsg_CheckedChanged
    '機能   : パスワード保存チェック切替
    '
    '返り値 :Nothing
    '
    '機能説明 : チェック時のみパスワード入力を有効にする
    '
    '-----------------------------------------------------------------------
    Private Sub chckNonMsg_CheckedChanged(sender As Object, e As EventArgs) Handles chckNonMsg.CheckedChanged
        ' The password can be typed only while the box is checked, and jigyosho_regist stores a
        ' password only in that case.
        If chckNonMsg.Checked Then
            txtPasswd.Enabled = True
        Else
            txtPasswd.Enabled = False
        End If

    End Sub

#End Region

#Region "btnClose_Click"
    '_____________________________________________________________________________________________________________
    'btnClose_Click
    '機能   : BTN SUB
    '
    '返り値 :Nothing
    '
    '機能説明 :
    '     
    '_____________________________________________________________________________________________________________
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

#End Region

#Region "Init function"
    '-----------------------------------------------------------------------
    '   init
    ' 
    ' 機能  : データ初期化処理
    '
    ' 返り値　：Nothing
    '-----------------------------------------------------------------------
    Public Function init() As Boolean
        ' Gets the database object first, because read_init and every later handler use it.
        clsSQLite = SQLite.GetInstance
        init_controles()
        ' Data is read after the controls are reset, so the grid is rebound with empty edit
        ' fields.
        read_init()
        Return True
    End Function
#End Region

#Region "init_controles function"
    '-----------------------------------------------------------------------
    '   init_controles
    ' 
    ' 機能  : ControlのReset処理
    '
    ' 返り値　：Nothing
    '-----------------------------------------------------------------------
    Public Sub init_controles()
        ' Clearing txtUserID fires its TextChanged handler; the Enabled assignments below run
        ' afterwards, so they set the final state of btnRegist and grpJigyosho.
        txtUserID.Text = String.Empty
        txtPasswd.Text = String.Empty
        txtJigyoshoNum.Text = String.Empty
        txtUserID.Enabled = True
        grpJigyosho.Enabled = False
        btnRegist.Enabled = False
        btnDel.Enabled = False
        listJigyosho.Items.Clear()
        dgvUser.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        statusLbl.Text = String.Empty
        ' Unchecking fires chckNonMsg_CheckedChanged, which already disables the password box; the
        ' next line sets the same state directly.
        chckNonMsg.Checked = False
        txtPasswd.Enabled = False
    End Sub
#End Region

#Region "read_init function"
    '-----------------------------------------------------------------------
    '   read_init
    ' 
    ' 機能  : データ取得
    '
    ' 返り値　：Nothing
    '-----------------------------------------------------------------------
    Public Sub read_init()
        'Userデータソースの取得
        ValueMUsersDataSource = clsSQLite.ExecuteQuery(String.Format("SELECT * FROM {0} ORDER BY sort", "m_users"))
        ' Rebinding replaces whatever table the grid showed, including a sorted copy made by
        ' movedgvRecord, so unsaved order changes are lost.
        dgvUser.DataSource = Me.ValueMUsersDataSource
    End Sub

#End Region

#Region "setRemoveHandler"
    '=============================================================================
    ' 機能      :setRemoveHandler
    '
    ' 返り値    : Nothing
    '
    ' 機能説明  : dgvUser_SelectedChanged　イベント解除
    '
    ' 備考      :
    '=============================================================================
    Public Sub setRemoveHandler()
        ' Paired with setAddHandler; each removal is followed by an add in a Finally block, so the
        ' handler is never left attached twice.
        RemoveHandler Me.dgvUser.SelectionChanged, AddressOf Me.dgvUser_SelectionChanged
    End Sub
#End Region

#Region "setAddHandler"
    '=============================================================================
    ' 機能      :setAddHandler
    '
    ' 返り値    : Nothing
    '
    ' 機能説明  : dgvUser_SelectionChanged　イベント再設定
    '
    ' 備考      :
    '=============================================================================
    Public Sub setAddHandler()
        ' Re-attaches the handler that setRemoveHandler removed.
        AddHandler Me.dgvUser.SelectionChanged, AddressOf Me.dgvUser_SelectionChanged
    End Sub

#End Region

#Region "jigyosho_regist function"
    '-----------------------------------------------------------------------
    '   jigyosho_regist
    ' 
    ' 機能  : 登録処理
    '
    ' 返り値　：Boolean
    '-----------------------------------------------------------------------
    Private Function jigyosho_regist() As Boolean
        MyLogger.Info("[jigyosho_regist] START")
        Dim blnResult As Boolean
        Try

            ' This flag is set True only when an office insert fails, so True here means the
            ' transaction must be rolled back.
            blnResult = False
            Dim objMUsers As New m_users
            objMUsers.UserId = txtUserID.Text.Trim
            ' With the box unchecked Passwd is never assigned, so the user is saved without a
            ' password.
            If chckNonMsg.Checked Then
                objMUsers.Passwd = txtPasswd.Text.Trim
            End If
            MyLogger.Info("[objMUsers.UserId] " & objMUsers.UserId)
            ' The password itself is never logged; only eight asterisks appear when one is set.
            MyLogger.Info("[objMUsers.Passwd] " & If(String.IsNullOrEmpty(objMUsers.Passwd), "", "********"))
            '1.トランザクション開始
            clsSQLite.BeginTransaction()

            ''2.USERS　更新子処理実行
            If objMUsers.regist Then
                '事業所数が1件以上の場合

                If listJigyosho.Items.Count > 0 Then
                    '登録済みの事業所があれば古い情報を削除してから登録
                    If m_jigyoshos.getCountByUserId(objMUsers.UserId, clsSQLite) > 0 Then
                        ' Existing office rows for the user are deleted first so the list fully
                        ' replaces them. When the list is empty this block is skipped, and office
                        ' rows already stored are left as they are.
                        If Not m_jigyoshos.deleteByUserId(objMUsers.UserId, clsSQLite) Then
                            clsSQLite.Rollback()
                            Return False
                        End If
                    End If

                    '4.事業所登録繰り返し
                    Dim intCnt As Integer = 1
                    ' Inserted in list order with Sort counting from 1. A list of "A", "", "B"
                    ' stores A with sort 1 and B with sort 2, because blank items are skipped and
                    ' do not use a number.
                    For Each txtJigyosho As Object In Me.listJigyosho.Items

                        '5.事業所更新子処理実行
                        Dim objMJigyoshos As New m_jigyoshos
                        Dim strJigyoCode As String = DirectCast(txtJigyosho, String)

                        If strJigyoCode.Trim.Length > 0 Then
                            objMJigyoshos.UserId = objMUsers.UserId
                            objMJigyoshos.Code = strJigyoCode.Trim
                            objMJigyoshos.Sort = intCnt
                            MyLogger.Info("[objMJigyoshos.UserId] " & objMJigyoshos.UserId)
                            MyLogger.Info("[objMJigyoshos.Code] " & objMJigyoshos.Code)
                            MyLogger.Info("[objMJigyoshos.Sort] " & objMJigyoshos.Sort)
                            ' The true branch is empty; only a failed insert needs handling.
                            If objMJigyoshos.insert Then
                            Else
                                ' Stops at the first failed insert; the rollback below also undoes
                                ' the user row and the earlier deletes.
                                blnResult = True
                                'エラーログ処理　必要なし
                                Exit For
                            End If
                            intCnt = intCnt + 1
                        End If
                    Next
                    '登録エラーだった場合
                    If blnResult Then
                        'ロールバック
                        clsSQLite.Rollback()
                        Return False
                    End If
                    ' User and offices are committed together only after every insert has
                    ' succeeded.
                    clsSQLite.EndTransaction()
                    Return True

                Else
                    'トランザクション終了
                    clsSQLite.EndTransaction()
                    ' With no office numbers only the user row is committed.
                    Return True
                End If
            Else
                'エラーログ処理　必要なし
                'ロールバック
                clsSQLite.Rollback()
                ' A failed user save rolls back before any office row is touched.
                Return False
            End If
        Catch ex As Exception
            ' Rethrown so btnRegist_Click shows the error instead of treating it as a plain False
            ' result.
            Throw ex
        Finally
            clsSQLite.Rollback()
        End Try
    End Function

#End Region

#Region "jigyosho_delete"
    '=============================================================================
    ' 機能      :jigyosho_delete 事業所削除処理
    '
    ' 返り値    :BOOL
    '
    ' 機能説明  : DB操作実行
    '             m_user削除→m_jigyoshos　削除の順で動作
    ' 備考      :
    '=============================================================================
    Private Function jigyosho_delete() As Boolean
        MyLogger.Info("[jigyosho_delete()] START")
        '1.削除処理
        Try
            Dim users As New m_users
            users.UserId = txtUserID.Text.Trim
            ' The password is assigned but only the user ID appears in the log.
            users.Passwd = txtPasswd.Text.Trim
            MyLogger.Info("[削除ユーザ] " & users.UserId)

            'トランザクションスタート
            clsSQLite.BeginTransaction()
            'ユーザ削除子処理実行
            If users.delete Then
                '事業所数が１件以上の場合
                If m_jigyoshos.getCountByUserId(users.UserId, clsSQLite) > 0 Then

                    'jigyoshoテーブル削除実行
                    If m_jigyoshos.deleteByUserId(users.UserId, clsSQLite) Then
                        ' Commits the user delete and the office delete together. If
                        ' deleteByUserId returns False there is no commit here.
                        clsSQLite.EndTransaction()
                        MyLogger.Info("[m_users, m_jigyousyosをコミット] ")

                    End If
                Else
                    '事業所削除件数が0件
                    clsSQLite.EndTransaction()
                    ' A user with no office rows is committed after the user delete alone.
                    MyLogger.Info("[m_usersのみコミット] ")
                End If
            Else
                ' Returns False only when users.delete reports failure; nothing is committed in
                ' that case.
                Return False
            End If
        Catch ex As Exception
            ' Errors are shown here rather than passed to btnDel_Click, and the method then
            ' returns True.
            ErrDialog.ErrorDialogOpen(ex, "")
        Finally
            clsSQLite.Rollback()
        End Try
        Return True
    End Function
#End Region

#Region "setJigyoshoInfo"
    '---------------------------------------------
    ' setJigyoshoInfo
    ' 
    ' 機能  : setJigyoshoInfo
    ' 
    ' 返り値: Nothing
    ' 
    ' 機能説明: 
    ' 
    ' 備考  : 
    '---------------------------------------------
    Private Sub setJigyoshoInfo(users_id As String)
        'データソースのクリア
        Me.listJigyosho.Items.Clear()

        '事業所情報取得
        Dim datajigyoho As DataTable = clsSQLite.ExecuteQuery(String.Format("SELECT * FROM {0} WHERE user_id = '{1}'", "m_jigyoshos", users_id.Replace("'", "''")))

        ' The office rows are read by user_id with single quotes in the ID doubled, and the query
        ' has no ORDER BY, so the list follows whatever order the database returns rather than the
        ' stored Sort.
        For Each record As DataRow In datajigyoho.Rows
            listJigyosho.Items.Add(record("code"))
        Next record

    End Sub

#End Region

#Region "dataRefresh"
    '-----------------------------------------------
    '   dataRefresh()
    '
    ' 機能  : リフレッシュ処理
    '
    ' 返り値　：Nothing
    '-----------------------------------------------
    Private Sub dataRefresh()
        '1.dgvのリセット
        Me.read_init()
        '2.新規ボタン押す
        btnNew.PerformClick()
    End Sub

#End Region
End Class
