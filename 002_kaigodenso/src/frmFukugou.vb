' Decrypts .kcps files, chosen in a file dialog or dropped on the panel, and unpacks the zip they
' contain. Both entry points pass each path in turn to fileFukugou, which asks for confirmation
' and creates a folder beside the file, named after it. It then calls API_Decode, which has
' DensoSeikyuAPILibrary write the decrypted output into that folder. Next, fileFukugou takes the
' first zip found under that folder, checks that every entry stays inside its extraction folder,
' extracts it and deletes the zip. Each file's errors are caught inside fileFukugou, so a failure
' on one file does not stop the rest of a batch.
Imports System.Windows.Forms
Imports System.IO
Imports Ionic.Zip
Imports TorneLix
Public Class frmFukugou

    '================================================================================
    ' フォームロード
    '================================================================================
    Private Sub frmFukugou_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    '================================================================================
    ' btnSelectFile.Click
    '================================================================================
    Private Sub btnSelectFile_Click(sender As Object, e As EventArgs) Handles btnSelectFile.Click
        MyLogger.Info("[btnSelectFile_Click] START")
        ' OpenFileDialogクラスのインスタンスを作成
        Try
            Dim dialog As New OpenFileDialog()
            dialog.FileName = ""
            ' Because RestoreDirectory is set below, the dialog puts the process's current
            ' directory back after closing, so later relative paths are unaffected.
            dialog.InitialDirectory = "C:\"

            ' []内に指定した、*.xx の内容は入力チェックに設定されることを期待する。
            dialog.Filter = "KCPSファイル(*.kcps)|*.kcps|すべてのファイル(*.*)|*.*"
            ' FilterIndex is 1-based, so the .kcps filter is preselected.
            dialog.FilterIndex = 1

            ' タイトルを設定する
            dialog.Title = "暗号化ファイル(kcps)を選択してください"

            dialog.RestoreDirectory = True
            'ファイルが存在しない時にエラーメッセージを表示する
            dialog.CheckFileExists = True
            ' ファイルパスが存在しない時にエラーメッセージを表示する
            dialog.CheckPathExists = True
            ' 複数選択の許可
            dialog.Multiselect = True

            'ダイアログを表示
            If dialog.ShowDialog() = DialogResult.OK Then
                '処理
                For Each filePath As String In dialog.FileNames
                    ' Each selected file gets its own confirmation prompt, and a cancel skips only
                    ' that file.
                    fileFukugou(filePath)
                Next
            End If
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
        MyLogger.Info("[btnSelectFile_Click] END")
    End Sub

    '================================================================================
    ' pnlDecryption.DragEnter
    '================================================================================
    Private Sub pnlDecryption_DragEnter(sender As Object, e As DragEventArgs) Handles pnlDecryption.DragEnter
        ' Only file-list drops show the copy cursor; with Effect None the drop is refused and
        ' DragDrop is not raised.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' ドラッグされてきたのがファイルなら受け付ける
            e.Effect = DragDropEffects.Copy
        Else
            ' ファイル以外は受け付けない
            e.Effect = DragDropEffects.None
        End If
    End Sub

    '================================================================================
    ' pnlDecryption.DragDrop
    '================================================================================
    Private Sub pnlDecryption_DragDrop(sender As Object, e As DragEventArgs) Handles pnlDecryption.DragDrop
        MyLogger.Info("[pnlDecryption_DragDrop] STRT")
        Try
            'ドロップされたファイル群
            Dim filePaths As String()
            ' GetData returns Object, and it is assigned to the String array by implicit
            ' conversion, giving the full path of each dropped item.
            filePaths = e.Data.GetData(DataFormats.FileDrop, False)

            'ファイルパス分洗い出し
            For i As Integer = 0 To filePaths.Length - 1 Step 1
                Dim filePath As String = filePaths(i)

                '-----------------------------------
                ' 復号化の呼び出し
                '-----------------------------------
                fileFukugou(filePath)
            Next
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
        MyLogger.Info("[pnlDecryption_DragDrop] END")
    End Sub

    '================================================================================
    ' fileFukugou
    '================================================================================
    Private Sub fileFukugou(filePath As String)
        ' Any exception ends this file; it is logged and shown to the user in an error dialog.
        Try
            MyLogger.Info("[fileFukugou] START")
            'ファイル名の取得
            Dim fileName = Path.GetFileName(filePath)
            MyLogger.Info(String.Format("filename:" & "{0}", fileName))
            'ダイアログを表示
            Dim msg = MessageBox.Show("「" & fileName & "」の解凍を行います。暗号化ファイルと同じフォルダ内に同名の新たなフォルダを作成して解凍します。", _
                                      "確認",
                                      MessageBoxButtons.OKCancel,
                                      MessageBoxIcon.Information,
                                      MessageBoxDefaultButton.Button2)

            '「OK」が選択された時

            If msg = DialogResult.OK Then
                ' The output folder is the source path minus its extension: C:\data\abc.kcps gives
                ' C:\data\abc, and an existing folder of that name is reused without being
                ' cleared.
                Dim msgResult As Boolean = False
                ' 解凍先フォルダ名
                Dim fName = Path.GetFileNameWithoutExtension(filePath)
                ' 復号化対象の親フォルダ
                Dim pathOyaFolder = Path.GetDirectoryName(filePath)
                ' 解凍ファイル出力先パス
                Dim renamePath = pathOyaFolder & "\" & fName
                ' 同名の解凍先フォルダが存在しない場合は、フォルダ作成
                If Not (IO.Directory.Exists(renamePath)) Then
                    IO.Directory.CreateDirectory(renamePath)
                    MyLogger.Info(String.Format("「{0}」を作成しました", renamePath))
                End If

                '-----------------------------------
                ' 復号化の呼び出し
                '-----------------------------------
                MyLogger.Info(String.Format("API_Decodeによる複合開始"))
                ' API_Decode shows its own message on a failed result and returns False, and
                ' exceptions it raises propagate to the Catch below.
                msgResult = API_Decode(filePath, renamePath)

                ' 復号化に成功してた場合
                If msgResult Then

                    '-----------------------------------
                    '復号化directory配下から、zipファイルを抽出
                    '-----------------------------------
                    MyLogger.Info(String.Format("API_Decodeによる複合成功"))

                    ' Subfolders are searched too, so a zip anywhere under the output folder is
                    ' found; only the first match is used, and any further zips are left
                    ' untouched.
                    Dim arrZipFiles As String() = IO.Directory.GetFiles(renamePath, _
                                                                      "*.zip", _
                                                                      IO.SearchOption.AllDirectories)


                    Dim strZipFilePath As String = String.Empty

                    ' If the decoded output holds no zip, nothing further happens and no
                    ' completion message is shown.
                    If arrZipFiles.Count > 0 Then
                        strZipFilePath = arrZipFiles(0)

                        'zipの格納path
                        Dim zipFolder As String
                        ' The zip is extracted beside itself into a folder named after it:
                        ' C:\data\abc\sub\x.zip extracts to C:\data\abc\sub\x.
                        zipFolder = Path.GetDirectoryName(strZipFilePath)
                        'zipの格納pathにzipの名前を付与
                        Dim strZipFile As String = Path.GetFileNameWithoutExtension(strZipFilePath)
                        '解凍先path
                        Dim strZipDir = Path.Combine(zipFolder, strZipFile)

                        '-----------------------------------
                        ' ZIP解凍
                        '-----------------------------------
                        '対象のZIPファイルを読み込む
                        MyLogger.Info(String.Format("ZIP解凍開始"))
                        Using zip1 As ZipFile = New ZipFile(strZipFilePath)
                            '各エントリの出力先が解凍先フォルダ内に収まることを確認
                            Dim strZipDirFull As String = Path.GetFullPath(strZipDir).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
                            ' Every entry is checked before ExtractAll, so a single entry that
                            ' resolves outside the folder, such as ..\x.txt, aborts the whole zip
                            ' before anything is written.
                            For Each entry As ZipEntry In zip1
                                Dim entryFullPath As String = Path.GetFullPath(Path.Combine(strZipDir, entry.FileName))
                                ' The compared prefix ends with a separator, so a sibling folder
                                ' such as ...\x2 does not pass as being inside ...\x; case is
                                ' ignored, matching Windows path rules.
                                If Not entryFullPath.StartsWith(strZipDirFull, StringComparison.OrdinalIgnoreCase) Then
                                    Throw New IOException(String.Format("ZIP内のパスが解凍先フォルダの外を指しています:{0}", entry.FileName))
                                End If
                            Next
                            '解凍
                            zip1.ExtractAll(strZipDir)
                        End Using
                        ' The zip is deleted only after extraction finishes without throwing; if
                        ' extraction fails, the zip stays in place.
                        MyLogger.Info(String.Format("ZIP解凍終了"))

                        '-----------------------------------
                        ' ZIPファイル削除
                        '-----------------------------------
                        MyLogger.Info(String.Format("ZIPファイル削除開始:" & strZipFilePath))
                        'zipファイルを削除
                        System.IO.File.Delete(strZipFilePath)
                        MyLogger.Info(String.Format("ZIPファイル削除終了:" & strZipFilePath))

                        '-----------------------------------
                        ' 解凍完了メッセージ
                        '-----------------------------------
                        MessageBox.Show("解凍が終了しました。",
                                                             "確認",
                                                             MessageBoxButtons.OK,
                                                             MessageBoxIcon.Information,
                                                             MessageBoxDefaultButton.Button1)
                    End If
                Else
                    ' The failure details were already shown by API_Decode, so only a log line is
                    ' written here.
                    MyLogger.Info(String.Format("API_Decodeによる複合失敗"))
                End If
            End If

        Catch ex As Exception
            ' システムエラーの場合、kcpsファイルが暗号化されていないと判断し、処理終了。
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
        MyLogger.Info("[fileFukugou] END")
    End Sub


    ''' <summary>
    ''' Returns True when the library reports Success, and otherwise shows the result code, message
    ''' ID and message in a message box and returns False; read errors and library exceptions are
    ''' not caught here.
    ''' </summary>
    Private Function API_Decode(fukugoFilePath As String, fukugosakiDir As String)
        MyLogger.Info("[API_Decode] START")

        ' The whole file is read into memory and handed to the library as a MemoryStream, so file
        ' size is bounded by available memory.
        Dim filebt = My.Computer.FileSystem.ReadAllBytes(fukugoFilePath)

        'case2
        Dim encryptedFileStream As System.IO.Stream = New System.IO.MemoryStream(filebt)

        'APIファイル名＋/を結合して、API_Decodeを実行する。
        Dim result As New DensoSeikyuAPILibrary.ResultClass.FukugoResult()
        ' The output folder is passed with a trailing backslash appended, and fileFukugou later
        ' looks under it for the decoded files.
        result = DensoSeikyuAPILibrary.LogicClass.DecodeLogic.CallDecodeTool(encryptedFileStream, fukugosakiDir & "\")

        '解凍に失敗 成功以外の場合は、処理を終了
        If result.result <> DensoSeikyuAPILibrary.Enum.Result.Success Then
            Dim msg = String.Concat("処理結果：", result.result.ToString(), vbCrLf, _
                      "メッセージID：", result.messageId, vbCrLf, _
                      "メッセージ：", result.message)
            System.Windows.Forms.MessageBox.Show(msg)
            Return False
        End If
        Return True
    End Function

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
