Imports System.Globalization
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>SQLite</summary>
    Public Property clsSQLite() As SQLiteManager.SQLite

    ''' <summary>ログインIDユーザーマスターの取得完了フラグ</summary>
    Private Property FindLoginIdFlg As Boolean

    ''' <summary>事業所番号ユーザー取得完了フラグ</summary>
    Private Property FindJigyoshoBangoFlg As Boolean

    ''' <summary>ユーザーマスタ（ログインID）</summary>
    Private Property DT_MUSERS As DataTable

    ''' <summary>クラスのカプセル化</summary>
    Private Property ClsPropetySetting As PropetySetting

    ''' <summary>作業する通知HTMLファイルのパス</summary>
    Public Property WORK_TUUCHI_HTML_PATH As String


    ''' <summary>サイレントモードの追加データ（到達確認画面）を取得し、HTMLファイルとして開きます。</summary>
    Private Function getSilentAdditionalData() As Boolean

        ' Builds a timestamped HTML file in the temp folder from the silent-mode additional data
        ' and opens it with the shell's default handler; it returns True only when the file exists
        ' and was started, and any exception is swallowed, leaving the function's default False.
        MyLogger.Info("[getSilentAdditionalData] STRT")

        Try
            ' A fixed subfolder under the user's temp path; deleteTempDensoHTMLFile later removes
            ' the AdditionalData_* files from this same folder.
            Dim workDirPath As String = Path.Combine(Path.GetTempPath(), "denso_silent_additional_html")
            If Not Directory.Exists(workDirPath) Then
                safeCreateDirectory(workDirPath)
                MyLogger.Info("[作業フォルダ作成] " & workDirPath)
            End If

            ' The name is stamped to the second, so two calls within the same second share one
            ' name, and the append flag used at the write below adds to that existing file.
            Dim htmlFileName As String = "AdditionalData_" & DateTime.Now.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture) & ".html"
            Dim htmlFilePath As String = Path.Combine(workDirPath, htmlFileName)
            MyLogger.Info("[到達確認画面_HTML名] " & htmlFilePath)

            Dim additionalStream As Stream = Nothing
            ' The library may return Nothing; in that case nothing is written and the existence
            ' check below decides the outcome.
            additionalStream = TorneLix.DensoSeikyuAPILibrary.SilentModeManager.GetAdditionalData()

            If additionalStream IsNot Nothing Then
                Dim fileBytes As Byte() = Nothing
                ' In Visual Basic the bound is the upper index, so this buffer holds 32769 bytes.
                Dim buffer(32768) As Byte
                Using readStream As Stream = additionalStream
                    Using ms As New MemoryStream()
                        ' Copies the stream in chunks until Read returns 0, so the whole payload
                        ' ends up in memory before anything touches the disk.
                        Do
                            Dim readSize As Integer = readStream.Read(buffer, 0, buffer.Length)
                            If readSize > 0 Then
                                ms.Write(buffer, 0, readSize)
                            Else
                                Exit Do
                            End If
                        Loop
                        fileBytes = ms.ToArray()
                    End Using
                End Using
                ' The append argument is True, so an existing file of the same name grows rather
                ' than being replaced.
                My.Computer.FileSystem.WriteAllBytes(htmlFilePath, fileBytes, True)
            End If

            ' Only an existing file is opened. With no stream and no earlier file of the same
            ' name, the function logs the path and falls through to the default False.
            If File.Exists(htmlFilePath) Then
                Process.Start(htmlFilePath)
                Return True
            Else
                MyLogger.Info("[到達確認画面_存在しない] " & htmlFilePath)
            End If

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>署名送信ステータスを取得し、届確認一覧に表示します。</summary>
    Private Function API_GetShomeiStatus() As Boolean

        ' Fetches the signature transmission statuses for the chosen year and month and rebuilds
        ' the arrival list grid from them, one row per returned item. It returns False only for a
        ' result that is neither Success nor Cancel. Every exception is rethrown to the caller.
        Try
            MyLogger.Info("[API_GetShomeiStatus] START")

            Dim nowDate As DateTime = DateTime.Now
            Dim jigyoshoBango As String = lblJigyoshoBango.Text
            Dim todofukenBango As String = lblLoginID.Text.Substring(2, 2)
            Dim userId As String = lblLoginID.Text
            Dim userIdDisableFlag As Boolean = False
            ' Enables silent mode before the API call. A False result (empty password) does not
            ' stop the call that follows.
            Dim silentResult As Boolean = applySilentMode()
            Dim logMessage As String = String.Empty

            ' An empty combo box falls back to the current year or month, so the period is always
            ' six characters such as "2024" & "05" → "202405" when both are blank.
            Dim targetYear As String = If(String.IsNullOrEmpty(cmbKekkaTargetY.Text), nowDate.ToString("yyyy", CultureInfo.InvariantCulture), cmbKekkaTargetY.Text)
            Dim targetMonth As String = If(String.IsNullOrEmpty(cmbKekkaTargetM.Text), nowDate.ToString("MM", CultureInfo.InvariantCulture), cmbKekkaTargetM.Text)
            Dim shoritaishoNengetsu As String = targetYear & targetMonth

            logMessage = String.Format("jigyoshoBango : {0}, seikyusakiTodofukenBango:{1}, shoritaishoNengetsu:{2}, userID:{3}, userIdDisableFlag:{4}", jigyoshoBango, todofukenBango, shoritaishoNengetsu, userId, userIdDisableFlag)
            MyLogger.Info("[署名送信ステータス取得処理のパラメータ] :" & logMessage)

            Dim statusResult As New TorneLix.DensoSeikyuAPILibrary.ResultClass.ShomeiStatusResult()
            statusResult = TorneLix.DensoSeikyuAPILibrary.LogicClass.ShomeiLogic.GetShomeiStatus(jigyoshoBango, todofukenBango, Nothing, shoritaishoNengetsu, userId, userIdDisableFlag)

            ' A Cancel result is logged and then treated like Success, so the grid is still
            ' rebuilt from whatever statusResult holds.
            If statusResult.result <> TorneLix.DensoSeikyuAPILibrary.[Enum].Result.Success Then
                If statusResult.result <> TorneLix.DensoSeikyuAPILibrary.[Enum].Result.Cancel Then
                    logMessage = "処理結果：" & statusResult.result.ToString() & vbCrLf & "メッセージID：" & statusResult.messageId & vbCrLf & "メッセージ：" & statusResult.message
                    MyLogger.Info("[署名送信ステータス取得処理の戻り値] :" & logMessage)
                    Return False
                End If
                MyLogger.Info("[API_GetShomeiStatus] : 署名送信キャンセル")
            Else
                MyLogger.Info("[API_GetShomeiStatus] :署名送信ステータス失敗")
            End If

            ' The grid is cleared before refilling, so rows from a previous query never remain.
            dgvReacheList.Rows.Clear()

            ' logMessage is reused here as a CSV-style dump whose header matches the field order
            ' appended for each row below.
            logMessage = Environment.NewLine & "reach_num, target_ym, basic_status_code, basic_status_name, sub_status_code, sub_status_name, reach_err_msg_id, reach_err_msg" & Environment.NewLine

            ' A Nothing list leaves the grid empty and puts the "no results" text in the status
            ' bar; an empty but non-Nothing list also leaves the grid empty, but it clears the
            ' status text instead.
            If statusResult.seikyuInfoList IsNot Nothing Then
                MyLogger.Info("[API_GetShomeiStatus] : 500")

                For Each seikyuInfo As TorneLix.DensoSeikyuAPILibrary.ResultClass.SeikyuInfo In statusResult.seikyuInfoList
                    MyLogger.Info("[API_GetShomeiStatus] : 501")
                    dgvReacheList.Rows.Add()
                    ' Rows.Add() appends at the end, so the new row's index is Count - 1.
                    Dim rowIndex As Integer = dgvReacheList.Rows.Count - 1
                    MyLogger.Info("[API_GetShomeiStatus] : 502")

                    With dgvReacheList.Rows(rowIndex)
                        .Cells("reach_num").Value = seikyuInfo.totatsuNo
                        .Cells("target_ym").Value = seikyuInfo.shoriTaishoNengetsu
                        .Cells("basic_status_code").Value = seikyuInfo.kihonStatusCode
                        .Cells("basic_status_name").Value = seikyuInfo.kihonStatusName
                        .Cells("sub_status_code").Value = seikyuInfo.subStatusCode
                        .Cells("sub_status_name").Value = seikyuInfo.subStatusName
                        ' The error message cell is filled only when an error message ID is
                        ' present. Otherwise both error cells get empty strings, which
                        ' dgvReacheListSelectedChange later reads back as empty.
                        If seikyuInfo.formErrorMessageId IsNot Nothing Then
                            .Cells("reach_err_msg_id").Value = seikyuInfo.formErrorMessageId
                            .Cells("reach_err_msg").Value = seikyuInfo.formErrorMessage
                        Else
                            .Cells("reach_err_msg_id").Value = ""
                            .Cells("reach_err_msg").Value = ""
                        End If
                        ' These three cells carry fixed button captions for the cancel request,
                        ' cancel result and inspection result actions on each row.
                        .Cells("cancel_request").Value = "取消依頼"
                        .Cells("cancel_result").Value = "取消結果取得"
                        .Cells("examine_result").Value = "受付点検結果取得"

                        logMessage = logMessage & seikyuInfo.totatsuNo & "," & seikyuInfo.shoriTaishoNengetsu & "," & seikyuInfo.kihonStatusCode & "," & seikyuInfo.kihonStatusName & "," & seikyuInfo.subStatusCode & "," & seikyuInfo.subStatusName & "," & seikyuInfo.formErrorMessageId & "," & seikyuInfo.formErrorMessage & Environment.NewLine
                    End With

                    MyLogger.Info("[API_GetShomeiStatus] : 520")
                Next

                MyLogger.Info(logMessage)
                ToolStripStatusLabel1.Text = String.Empty
            Else
                ToolStripStatusLabel1.Text = "対象年月の送信結果はありませんでした。"
                MyLogger.Info("対象年月の送信結果はありませんでした。")
            End If

            MyLogger.Info("[API_GetShomeiStatus] : 550")
            ' Clearing the selection keeps a stale selected row from immediately triggering the
            ' notice display.
            dgvReacheList.ClearSelection()

            MyLogger.Info("[API_GetShomeiStatus] END")
            Return True

        Catch ex As Exception
            ' Rethrows with the original stack so the caller's handler sees the library or UI
            ' exception unchanged.
            Throw
        End Try

    End Function

    ''' <summary>送信済み署名の取消依頼を行います。</summary>
    ''' <param name="totatsuBango">到達番号</param>
    ''' <param name="rowIndex">届確認一覧の行番号</param>
    Private Function API_CancelShomeiSoshin(ByVal totatsuBango As String, ByVal rowIndex As Integer) As Boolean

        ' Asks for confirmation, then requests cancellation of the sent signature with the given
        ' arrival number. It returns True only when the library reports Success.
        MyLogger.Info("[API_CancelShomeiSoshin] START")

        Dim userId As String = lblLoginID.Text
        ' Unlike the status query, which passes False, this call passes True for
        ' userIdDisableFlag.
        Dim userIdDisableFlag As Boolean = True

        ' Button2 (No) is the default, so pressing Enter declines the request.
        Dim answer As DialogResult = MessageBox.Show("送信済み署名の取消依頼を行います。よろしいですか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

        If answer = DialogResult.Yes Then
            Dim silentResult As Boolean = applySilentMode()

            Dim torikeshiResult As New TorneLix.DensoSeikyuAPILibrary.ResultClass.ShomeiTorikeshiResult()
            ' The returned object replaces the one created on the line above.
            torikeshiResult = TorneLix.DensoSeikyuAPILibrary.LogicClass.ShomeiLogic.CancelShomeiSoshin(totatsuBango, userId, userIdDisableFlag)

            If torikeshiResult.result <> TorneLix.DensoSeikyuAPILibrary.[Enum].Result.Success Then
                Dim resultMessage As String = "処理結果：" & torikeshiResult.result.ToString() & vbCrLf & "メッセージID：" & torikeshiResult.messageId & vbCrLf & "メッセージ：" & torikeshiResult.message
                MyLogger.Info("[送信済み署名の取消依頼の戻り値] :" & resultMessage)
                ' Failures are shown to the user as well as logged, with the result, message ID
                ' and message on separate lines.
                MessageBox.Show(resultMessage)
                Return False
            Else
                ' On success the library's totatsuNo is logged as the cancel number next to the
                ' original arrival number.
                MyLogger.Info(String.Format("totatsuBango:{0}, userID:{1}, cancel_number:{2}", totatsuBango, userId, torikeshiResult.totatsuNo))
                Return True
            End If
        Else
            MyLogger.Info("[API_CancelShomeiSoshin] END")
            Return False
        End If

    End Function

    ''' <summary>署名送信の点検結果を取得し、通知フォルダに展開します。</summary>
    ''' <param name="totatsuBango">到達番号</param>
    Private Function API_GetShomeiSoshinTenkenKekka(ByVal totatsuBango As String) As Boolean

        ' Downloads the inspection result for an arrival number into a fresh temp folder. A .kcps
        ' file goes through decryptionFile, and a .zip file is unpacked straight into
        ' TUUCHI\<arrival number> under the current directory. It returns False for a declined
        ' prompt, an API failure, a rejected file name or a failed decryption, and True otherwise,
        ' including when no result was returned.
        MyLogger.Info("[API_GetShomeiSoshinTenkenKekka] START")

        Dim userId As String = lblLoginID.Text
        Dim userIdDisableFlag As Boolean = True

        Dim answer As DialogResult = MessageBox.Show("点検結果の取得を行います。よろしいですか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

        If answer = DialogResult.Yes Then
            Dim silentResult As Boolean = applySilentMode()

            Dim tenkenResult As New TorneLix.DensoSeikyuAPILibrary.ResultClass.ShomeiTenkenResult()
            tenkenResult = TorneLix.DensoSeikyuAPILibrary.LogicClass.ShomeiLogic.GetShomeiSoshinTenkenKekka(totatsuBango, userId, userIdDisableFlag)

            If tenkenResult.result <> TorneLix.DensoSeikyuAPILibrary.[Enum].Result.Success Then
                Dim resultMessage As String = "処理結果：" & tenkenResult.result.ToString() & vbCrLf & "メッセージID：" & tenkenResult.messageId & vbCrLf & "メッセージ：" & tenkenResult.message
                MyLogger.Info("[署名送信点検結果取得の戻り値] :" & resultMessage)
                Return False
            End If

            ' A Nothing stream means no inspection result exists; the user is told so, and the
            ' method still ends with True.
            If tenkenResult.tenkenKekka IsNot Nothing Then
                ' Each run gets its own folder stamped to the second, so separate downloads do not
                ' share files.
                Dim workDir As String = Path.Combine(Path.GetTempPath(), "denso_" & DateTime.Now.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture))
                MyLogger.Info("[一時フォルダ作成] " & workDir)
                safeCreateDirectory(workDir)

                Dim downloadFileName As String = tenkenResult.tenkenKekkaFileName
                MyLogger.Info("[ダウンロードファイル名] " & downloadFileName)

                ' GetFullPath resolves ".." and rooted names, so a name such as "..\x.zip"
                ' resolves outside workDir and fails the prefix test below.
                Dim downloadFilePath As String = Path.GetFullPath(Path.Combine(workDir, downloadFileName))
                ' The trailing separator keeps a sibling folder whose name merely begins with
                ' workDir's name from passing the StartsWith test.
                Dim workDirFullPath As String = Path.GetFullPath(workDir).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
                If Not downloadFilePath.StartsWith(workDirFullPath, StringComparison.OrdinalIgnoreCase) Then
                    MyLogger.Info("[ダウンロードファイル名不正] " & downloadFileName)
                    ' A rejected name removes the whole work folder before returning False.
                    DirManager.DeleteDirectory(workDir)
                    Return False
                End If

                Dim fileBytes As Byte() = Nothing
                Dim buffer(32768) As Byte
                Using readStream As Stream = tenkenResult.tenkenKekka
                    Using ms As New MemoryStream()
                        Do
                            Dim readSize As Integer = readStream.Read(buffer, 0, buffer.Length)
                            If readSize > 0 Then
                                ms.Write(buffer, 0, readSize)
                            Else
                                Exit Do
                            End If
                        Loop
                        fileBytes = ms.ToArray()
                    End Using
                End Using

                ' The full downloaded content is written in one call. Append is True, but the
                ' folder is new, so the file starts empty.
                My.Computer.FileSystem.WriteAllBytes(downloadFilePath, fileBytes, True)
                MyLogger.Info("[ファイル書き出し] " & downloadFilePath)

                ' The extension test is ordinal and case-sensitive. Any other extension, ".KCPS"
                ' included, matches neither branch, keeps workDir and still returns True.
                If Path.GetExtension(downloadFileName).Equals(".kcps") Then
                    ' decryptionFile returns a boxed Boolean, hence the CBool. On failure workDir
                    ' is kept and the method returns False.
                    If CBool(decryptionFile(downloadFilePath, totatsuBango, workDir)) Then
                        DirManager.DeleteDirectory(workDir)
                        MyLogger.Info("[workDir削除] " & workDir)
                    Else
                        Return False
                    End If
                ElseIf Path.GetExtension(downloadFileName).Equals(".zip") Then
                    ' Unlike decryptionFile, this branch does not delete an existing TUUCHI folder
                    ' for the arrival number before unzipping into it.
                    Dim tuuchiDirPath As String = Path.Combine(Directory.GetCurrentDirectory(), "TUUCHI", totatsuBango)
                    ZipManager.UnZip(downloadFilePath, tuuchiDirPath)
                    DirManager.DeleteDirectory(workDir)
                    MyLogger.Info("[workDir削除] " & workDir)
                End If
            Else
                ToolStripStatusLabel1.Text = "点検結果はありませんでした。"
                MessageBox.Show("点検結果はありませんでした。")
            End If
        Else
            Return False
        End If

        MyLogger.Info("[API_GetShomeiSoshinTenkenKekka] END")
        Return True

    End Function

    ''' <summary>暗号化されたファイルを復号し、通知フォルダに解凍します。</summary>
    ''' <param name="targetFilePath">復号するファイルのパス</param>
    ''' <param name="totatsuBango">到達番号</param>
    ''' <param name="workDir">作業フォルダ</param>
    Public Function decryptionFile(ByVal targetFilePath As String, ByVal totatsuBango As String, ByVal workDir As String) As Object

        ' Decrypts the downloaded file into a nested work folder and unpacks the resulting
        ' <arrival number>.zip into TUUCHI\<arrival number> under the current directory, the
        ' folder that dispTUUCHI later reads. It returns a boxed Boolean: False when the decode
        ' tool does not report Success, True after the unzip.
        MyLogger.Info("[decryptionFile] STR")

        Dim tuuchiDirPath As String = Path.Combine(Directory.GetCurrentDirectory(), "TUUCHI", totatsuBango)

        ' A nested folder separates the decode tool's output from the encrypted download sitting
        ' in workDir.
        Dim workDir2 As String = Path.Combine(workDir, "workDir2")
        safeCreateDirectory(workDir2)
        MyLogger.Info("[workDir2フォルダ作成] " & workDir2)

        ' The whole encrypted file is loaded into memory and handed to the decode tool as a
        ' MemoryStream.
        Dim fileBytes As Byte() = My.Computer.FileSystem.ReadAllBytes(targetFilePath)
        Dim decodeStream As Stream = New MemoryStream(fileBytes)

        Dim fukugoResult As New TorneLix.DensoSeikyuAPILibrary.ResultClass.FukugoResult()
        MyLogger.Info("[DecodeLogic.CallDecodeTool実行] ")
        ' The output folder is passed with a trailing backslash appended.
        fukugoResult = TorneLix.DensoSeikyuAPILibrary.LogicClass.DecodeLogic.CallDecodeTool(decodeStream, workDir2 & "\")

        If fukugoResult.result <> TorneLix.DensoSeikyuAPILibrary.[Enum].Result.Success Then
            Dim resultMessage As String = "処理結果：" & fukugoResult.result.ToString() & vbCrLf & "メッセージID：" & fukugoResult.messageId & vbCrLf & "メッセージ：" & fukugoResult.message
            MyLogger.Info("[復号時のエラー] " & resultMessage)
            Return False
        Else
            MyLogger.Info("[zipファイルを解凍] " & totatsuBango & ".zip")
            ' The decode tool is expected to produce a zip named after the arrival number inside
            ' workDir2.
            Dim zipFilePath As String = Path.Combine(workDir2, totatsuBango & ".zip")
            ' Any earlier notice folder for this arrival number is deleted first, so files from a
            ' previous download do not mix with the new ones.
            If Directory.Exists(tuuchiDirPath) Then
                DirManager.DeleteDirectory(tuuchiDirPath)
                MyLogger.Info("[フォルダが存在すれば削除する] " & tuuchiDirPath)
            End If
            safeCreateDirectory(tuuchiDirPath)
            MyLogger.Info("[TuuchiDirPathフォルダ作成] " & tuuchiDirPath)
            ZipManager.UnZip(zipFilePath, tuuchiDirPath)
            Return True
        End If

    End Function

    ''' <summary>フォルダが存在しない場合のみ作成します。</summary>
    ''' <param name="path">作成するフォルダのパス</param>
    Public Function safeCreateDirectory(ByVal path As String) As DirectoryInfo
        ' Returns Nothing when the folder already exists and the created DirectoryInfo otherwise;
        ' the callers in this file ignore the return value.
        If Directory.Exists(path) Then
            Return Nothing
        Else
            Return Directory.CreateDirectory(path)
        End If
    End Function

    ''' <summary>署名送信の取消結果を取得し、取消結果画面に表示します。</summary>
    ''' <param name="totatsuBango">到達番号</param>
    ''' <param name="torikeshiTotatsuBango">取消の到達番号</param>
    ''' <param name="rowIndex">届確認一覧の行番号</param>
    Private Function API_GetShomeiSoshinTorikeshiKekka(ByVal totatsuBango As String, ByVal torikeshiTotatsuBango As String, ByVal rowIndex As Integer) As Boolean

        ' Asks for confirmation, fetches the cancellation result for an arrival number and cancel
        ' arrival number, and shows it in frmTorikeshiKekka. It returns True after a confirmed
        ' call that succeeds, whether or not results were found.
        MyLogger.Info("[API_GetShomeiSoshinTorikeshiKekka] START")

        Dim userId As String = lblLoginID.Text
        Dim userIdDisableFlag As Boolean = True

        Dim answer As DialogResult = MessageBox.Show("署名送信取消点結果の取得を行います。よろしいですか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)

        If answer = DialogResult.Yes Then
            Dim silentResult As Boolean = applySilentMode()

            Dim torikeshiKekkaResult As New TorneLix.DensoSeikyuAPILibrary.ResultClass.ShomeiTorikeshiKekkaResult()
            torikeshiKekkaResult = TorneLix.DensoSeikyuAPILibrary.LogicClass.ShomeiLogic.GetShomeiSoshinTorikeshiKekka(totatsuBango, torikeshiTotatsuBango, userId, userIdDisableFlag)

            If torikeshiKekkaResult.result <> TorneLix.DensoSeikyuAPILibrary.[Enum].Result.Success Then
                Dim resultMessage As String = "処理結果：" & torikeshiKekkaResult.result.ToString() & vbCrLf & "メッセージID：" & torikeshiKekkaResult.messageId & vbCrLf & "メッセージ：" & torikeshiKekkaResult.message
                MyLogger.Info("[署名送信取消結果取得の戻り値] :" & resultMessage)
                ' Exit Function leaves the return value at its default, False, after only logging
                ' the failure.
                Exit Function
            End If

            If torikeshiKekkaResult.torikeshiKekkaInfoList IsNot Nothing Then
                Dim frm As New frmTorikeshiKekka(torikeshiKekkaResult)
                ' The dialog is modal and owned by this form, and it is disposed explicitly
                ' because a form shown with ShowDialog is not disposed on close.
                frm.ShowDialog(Me)
                frm.Dispose()
            Else
                ToolStripStatusLabel1.Text = String.Empty
                ToolStripStatusLabel1.Text = "対象の取消結果はありませんでした。"
                MyLogger.Info("対象の取消結果はありませんでした。")
            End If
            MyLogger.Info("[API_GetShomeiSoshinTorikeshiKekka] END")
            Return True
        End If

        MyLogger.Info("[API_GetShomeiSoshinTorikeshiKekka] END")
        Return False

    End Function

    ''' <summary>到達番号の体裁付通知が存在すれば表示します。</summary>
    ''' <param name="totatsuBango">到達番号</param>
    Private Function dispTUUCHI(ByVal totatsuBango As Object) As Boolean

        ' Looks for TUUCHI\<arrival number>\TransmitInfo.txt under the current directory, the
        ' folder layout that decryptionFile creates. If the file is found, the method renders it
        ' and returns True.
        MyLogger.Info("[dispTUUCHI] START")

        ' CStr of Nothing yields an empty or Nothing string, and IsNullOrEmpty treats both as no
        ' arrival number.
        If Not String.IsNullOrEmpty(CStr(totatsuBango)) Then
            Dim tuuchiDirPath As String = Path.Combine(Directory.GetCurrentDirectory(), "TUUCHI")
            MyLogger.Info("[tuuchiDirPath]" & tuuchiDirPath)

            Dim transmitInfoPath As String = Path.Combine(tuuchiDirPath, CStr(totatsuBango), "TransmitInfo.txt")
            MyLogger.Info("[TransmitInfo.txtの絶対パス]" & transmitInfoPath)

            If File.Exists(transmitInfoPath) Then
                dispWebBrowser(transmitInfoPath)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>体裁つきHTMLファイルをWebBrowserコントロールに表示します。</summary>
    ''' <param name="transmitInfoPath">TransmitInfo.txtファイルの絶対パス</param>
    Private Sub dispWebBrowser(ByVal transmitInfoPath As String)

        'スタイルシート
        Dim stylesheetUri = Path.Combine(Directory.GetCurrentDirectory(), "transform.xslt")
        ' Like Setting.xml: the copy in the current folder, or else the one shipped beside the program.
        If Not File.Exists(stylesheetUri) Then stylesheetUri = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "transform.xslt")
        ' Renders TransmitInfo.txt through transform.xslt twice: once into a string shown in
        ' WebBrowser1, and once into a temp HTML file whose path is kept in WORK_TUUCHI_HTML_PATH.
        MyLogger.Info("[stylesheetUriの絶対パス]" & stylesheetUri)


        Dim transformXslt As New Xml.Xsl.XslCompiledTransform()
        ' Load throws if the stylesheet is missing in both locations, and no handler here catches
        ' it.
        transformXslt.Load(stylesheetUri)

        Dim outStringBuilder As New System.Text.StringBuilder()

        Dim xmlWriterSetting As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
        xmlWriterSetting.Indent = True
        xmlWriterSetting.OmitXmlDeclaration = False

        ' The denso_tuuchi_ prefix is the pattern that deleteTempTuuchiFile matches when it cleans
        ' up.
        WORK_TUUCHI_HTML_PATH = Path.Combine(Path.GetTempPath(), "denso_tuuchi_" & DateTime.Now.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture)) & ".html"

        Using xw = Xml.XmlWriter.Create(outStringBuilder, xmlWriterSetting)
            ' This first transform fills the StringBuilder with indented output that includes an
            ' XML declaration, per the writer settings.
            transformXslt.Transform(transmitInfoPath, xw)

            ' This second transform writes the same output straight to the temp file, independent
            ' of the StringBuilder.
            transformXslt.Transform(transmitInfoPath, WORK_TUUCHI_HTML_PATH)

            MyLogger.Info("[テンポラリファイル作成]" & WORK_TUUCHI_HTML_PATH)
        End Using

        MyLogger.Info("[HTMLを出力します]")
        ' The browser shows the in-memory copy, not the temp file.
        WebBrowser1.DocumentText = outStringBuilder.ToString()

    End Sub

    ''' <summary>サイレントモード適用処理。</summary>
    Private Function applySilentMode() As Boolean

        ' Reads the credentials from the form's labels and enables the library's silent mode with
        ' them. It returns False without enabling anything when the trimmed password is empty, and
        ' it rethrows any exception from the library.
        MyLogger.Info("[applySilentMode] STRT")

        Try
            Dim pass As String = Me.lblJigyoshoPasswd.Text.Trim()
            Dim loginId As String = Me.lblLoginID.Text.Trim()
            Dim jigyoshobango As String = Me.lblJigyoshoBango.Text.Trim()
            Dim proxyUserid As String = Me.lblProxyUserid.Text.Trim()
            Dim proxyPasswd As String = Me.lblProxyPasswd.Text.Trim()
            ' Warnings are never ignored here; the flag is always False.
            Dim silentIgnoreWarningFlag As Boolean = False

            ' Both passwords are logged only as asterisks, or as an empty string when blank; the
            ' other values are logged as they are.
            MyLogger.Info("[applySilentMode] pass: " & If(String.IsNullOrEmpty(pass), String.Empty, "********"))
            MyLogger.Info("[applySilentMode] loginId: " & loginId)
            MyLogger.Info("[applySilentMode] jigyoshobango: " & jigyoshobango)
            MyLogger.Info("[applySilentMode] proxyUserid: " & proxyUserid)
            MyLogger.Info("[applySilentMode] proxyPasswd: " & If(String.IsNullOrEmpty(proxyPasswd), String.Empty, "********"))
            MyLogger.Info("[applySilentMode] silentIgnoreWarningFlag: " & silentIgnoreWarningFlag)

            MyLogger.Info(String.Format("ログインID: {0}, 事業所番号： {1}, P：{2}", loginId, jigyoshobango, If(String.IsNullOrEmpty(pass), String.Empty, "********")))

            If String.IsNullOrEmpty(pass) Then
                Return False
            End If

            TorneLix.DensoSeikyuAPILibrary.SilentModeManager.EnableSilentMode(pass, silentIgnoreWarningFlag, proxyUserid, proxyPasswd)

        Catch ex As Exception
            Throw
        End Try

        Return True

    End Function

    ''' <summary>届確認一覧の選択セルが変わったら、体裁付通知を探して表示する。</summary>
    ''' <param name="rowIndex">選択された行番号</param>
    Private Sub dgvReacheListSelectedChange(ByVal rowIndex As Object)

        ' Chooses what WebBrowser1 shows for the selected arrival list row: the stored error text
        ' for status 5C11 or 5C12, otherwise the rendered notice, or a prompt to fetch the
        ' inspection result when no notice exists.
        Dim errMessage As String = String.Empty

        ' rowIndex is an Object, so this comparison is late-bound; -1 means no row.
        If rowIndex = -1 Then
            Return
        End If

        Dim totatsuBango As String = Convert.ToString(dgvReacheList.Rows.Item(CInt(rowIndex)).Cells("reach_num").Value)
        ' This cell is read by position 9 rather than by column name.
        Dim torikeshiTotatsuBango As String = dgvReacheList.Rows.Item(CInt(rowIndex)).Cells(9).Value

        MyLogger.Info(String.Format("totatsuBango:{0}, torikeshiTotatsuBango:{1}", totatsuBango, torikeshiTotatsuBango))

        Dim basic_status_code As String = Convert.ToString(dgvReacheList.Rows.Item(CInt(rowIndex)).Cells("basic_status_code").Value)
        Dim basic_status_name As String = Convert.ToString(dgvReacheList.Rows.Item(CInt(rowIndex)).Cells("basic_status_name").Value)

        ' For these two codes the error ID and text from the grid replace the browser contents, so
        ' no notice lookup happens.
        If basic_status_code.Equals("5C11") Or basic_status_code.Equals("5C12") Then
            WebBrowser1.DocumentText = String.Empty

            Dim reach_err_msg_id As String = dgvReacheList.Rows.Item(CInt(rowIndex)).Cells("reach_err_msg_id").Value
            errMessage = dgvReacheList.Rows.Item(CInt(rowIndex)).Cells("reach_err_msg").Value
            ' The placeholder guarantees a non-empty message, so the next line always inserts " >>
            ' ". For example, ID "E1" with an empty message shows "E1 >>  エラーメッセージはありません。".
            If String.IsNullOrEmpty(errMessage) Then
                errMessage = " エラーメッセージはありません。"
            End If

            WebBrowser1.DocumentText = reach_err_msg_id + If(String.IsNullOrEmpty(errMessage), "", " >> " + errMessage)
        Else

            ' dispTUUCHI returns False when the arrival number is empty or the notice file is
            ' missing.
            Dim existframe As Boolean = dispTUUCHI(totatsuBango)

            If existframe = False Then
                Dim targetStatusList() As String = {"5C04", "5C05", "5C11", "5C12"}

                ' Array.IndexOf returns -1 when the code is absent, so the prompt appears only for
                ' a listed code. In this branch only 5C04 and 5C05 can reach it. For any other
                ' code the browser keeps its previous contents.
                If Not Array.IndexOf(targetStatusList, basic_status_code) < 0 Then
                    errMessage = " 受付点検結果の取得を行ってください。"
                    WebBrowser1.DocumentText = errMessage
                End If

            End If
        End If
    End Sub


    ''' <summary>ログファイルを削除する</summary>
    ''' <remarks>指定フォルダ内でアプリケーション起動日の翌日で生成されるファイル名が存在していた場合、</remarks>
    Private Sub deleteLogFile()
        ' Deletes the log whose MMdd key is tomorrow's. Because log names carry only month and
        ' day, that file comes from an earlier year and would otherwise share its name with
        ' tomorrow's log. On the last day of a month, AddDays rolls the key into the next month's
        ' 01.
        MyLogger.Info("[deleteLogFile] START")
        Try
            Dim appPath As String = My.Application.Info.DirectoryPath

            Dim today As DateTime = DateTime.Now
            Dim nextDay As DateTime = today.AddDays(1)
            Dim nextDayNameKey As String = nextDay.ToString("MMdd", CultureInfo.InvariantCulture)

            Dim removeFileName As String = String.Format("denso.{0}.log", nextDayNameKey)
            Dim removeFilePath As String = Path.Combine(appPath, "Logs", removeFileName)

            If System.IO.File.Exists(removeFilePath) = True Then
                MyLogger.Info("[削除対象ログファイル] " & removeFilePath)

                Dim fi As New System.IO.FileInfo(removeFilePath)
                fi.Delete()
                MyLogger.Info("[削除終了] " & removeFileName)
            End If
        Catch ex As Exception
            ' Failures are only logged, so log cleanup never blocks the caller.
            MyLogger.Info("[ログファイル削除例外発生] " & ex.Message)
        End Try
        MyLogger.Info("[deleteLogFile] END")
    End Sub

    ''' <summary>テンポラリに作成された追加データHTMLファイルを全部削除する</summary>
    Private Sub deleteTempDensoHTMLFile()
        ' Deletes every AdditionalData_* file under the silent-mode HTML folder, subfolders
        ' included. A missing folder or a failed delete ends in the empty Catch, and any files
        ' after the failure are left in place.
        Try
            Dim workdirPath As String = Path.Combine(Path.GetTempPath(), "denso_silent_additional_html")
            Dim workdir As New DirectoryInfo(workdirPath)
            Dim files As System.IO.FileInfo() = workdir.GetFiles("AdditionalData_*", SearchOption.AllDirectories)
            For Each file As System.IO.FileInfo In files
                System.IO.File.Delete(file.FullName)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>テンポラリに作成された通知HTMLファイルを全部削除する</summary>
    Private Sub deleteTempTuuchiFile()
        ' Deletes the non-read-only denso_tuuchi_* files anywhere under the temp path, subfolders
        ' included.
        Try
            Dim workdirPath As String = Path.GetTempPath()

            ' The enumeration is lazy and recursive, so an access error in any temp subfolder
            ' surfaces inside the loop and stops the remaining deletions through the empty Catch.
            Dim enumFileList As IEnumerable(Of String) = IO.Directory.EnumerateFiles(workdirPath, "denso_tuuchi_*", IO.SearchOption.AllDirectories)

            For Each fileName In enumFileList

                Dim attr As FileAttributes = File.GetAttributes(fileName)

                ' Read-only files are skipped, because File.Delete would throw on them and end the
                ' whole pass.
                Dim readOnlyFile As Boolean = (attr And FileAttributes.ReadOnly) = FileAttributes.ReadOnly

                If Not readOnlyFile Then
                    System.IO.File.Delete(fileName)
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' On load, the form appends the product version to its title, fits its height to the
            ' screen's working area, and obtains the SQLite singleton before calling init(). Any
            ' exception is shown through ErrDialog.
            MyLogger.Info("[WebQKANクラウド版伝送ソフトを起動しました]")
            Dim version As String = System.Windows.Forms.Application.ProductVersion

            Me.Text = String.Format("{0}  バージョン {1} ", Me.Text, version)
            MyLogger.Info("[バージョン] " & version)

            ' The height is clamped to the working area of the screen that holds the form, so the
            ' form is never taller than that area.
            If (Me.Height > Screen.GetWorkingArea(Me).Height) Then
                Me.Height = Screen.GetWorkingArea(Me).Height
            End If

            'データベースシングルトン生成
            clsSQLite = SQLiteManager.SQLite.GetInstance()

            ' clsSQLite is assigned before init() runs, so code inside init can use the database
            ' instance.
            init()

        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")

        End Try
    End Sub


End Class
