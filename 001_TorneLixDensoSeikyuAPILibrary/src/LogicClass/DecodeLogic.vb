' Decrypts an encrypted notification document by passing it to an external decode tool and turning
' what the tool reports into a FukugoResult. CallDecodeTool validates the input and creates a
' per-call folder under TEMP. It writes the encrypted bytes and a parameter file into that folder,
' then starts the tool from the registry-configured path and waits for it to exit.
' SetResultCallDecodeTool reads the error-info XML that the tool leaves in the same folder, then
' removes the folder. Exceptions become Error results, and silent mode is switched off on every
' exit path.
Imports System.IO
Imports System.Text

Namespace LogicClass
    ''' <summary>
    ''' 復号ツールの呼び出しを行うクラス
    ''' </summary>
    Public Class DecodeLogic

        ''' <summary>
        ''' 復号ツールを呼び出す
        ''' </summary>
        ''' <param name="fukugoFile">復号対象の暗号化通知書類</param>
        ''' <param name="fukugoTempDirectoryPath">復号ファイルの出力先フォルダパス</param>
        ''' <returns>請求サービス側から返却された応答情報</returns>
        Public Shared Function CallDecodeTool(ByVal fukugoFile As Stream,
                                              ByVal fukugoTempDirectoryPath As String) _
                                              As TorneLix.DensoSeikyuAPILibrary.ResultClass.FukugoResult
            ' One result object is shared by validation, the catch block and
            ' SetResultCallDecodeTool; each writes into it, and it is returned as it stands.
            Dim fukugoDataResult As New TorneLix.DensoSeikyuAPILibrary.ResultClass.FukugoResult
            ' Stays Nothing until the temp folder exists, so the catch block only tries to delete
            ' a folder that this call created.
            Dim strTempPathForDec As String = Nothing

            ' The steps must run in this order: validate; build a timestamp; create the folder;
            ' save the stream; write the parameter file; run the tool; read its result. The
            ' timestamp is seconds resolution plus an unpadded millisecond count, so ms 7 adds one
            ' digit and ms 123 adds three. It names both the DS_ temp folder and the .kcps file.
            ' Saving reads the caller's stream to the end and disposes it. Each step needs the
            ' folder or files made by the step before.
            Try
                'バリデーションチェック
                If Not ValidateCallDecodeTool(fukugoFile, fukugoTempDirectoryPath, fukugoDataResult) Then
                    ' Validation has already written the failure into the result; the Finally
                    ' block still runs on this early return, so silent mode is disabled here as
                    ' well.
                    Return fukugoDataResult
                End If

                'htmlファイル生成用一意文字列設定
                Dim systemTime As String = Now.ToString("yyyyMMddHHmmss") & Now.Millisecond.ToString

                '一時フォルダを作成する(文字列はhtmlファイル生成用一意文字列から作成)
                strTempPathForDec = CreateTemporarilyDirectory(systemTime)

                '暗号化した復号化通知書類を保存＆起動パラメタを出力する
                Dim strEncFilePath As String = SaveDecodeFile(strTempPathForDec, systemTime, fukugoFile)
                '起動パラメタ（エラー情報も含む）出力
                Dim strParamPath As String = Path.Combine(strTempPathForDec, "OfficeShinseiParam.txt")
                ' The error-info path written into the parameter file is the same
                ' decryptErrorInfo.xml that SetResultCallDecodeTool reads later, so the two names
                ' must change together.
                CreateParamFile(strTempPathForDec, strParamPath, strEncFilePath, fukugoTempDirectoryPath)

                '復号ツールを起動する
                Dim intExitCode As Integer = ExeDecodeTool(strParamPath)

                '復号ツールの起動結果を確認する。
                SetResultCallDecodeTool(strTempPathForDec, intExitCode, fukugoDataResult)
            Catch ex As Exception
                ' Any exception ends here and overrides fields already set. That includes failures
                ' in creating the temp folder, writing files, starting the tool or parsing its
                ' result.
                fukugoDataResult.result = [Enum].Result.Error
                fukugoDataResult.messageId = MessageID.S1DSM0001E.ToString
                fukugoDataResult.message = ErrorUtil.CallOutput(ex)
                ' 一時フォルダが残っていれば削除する
                If strTempPathForDec IsNot Nothing AndAlso Directory.Exists(strTempPathForDec) Then
                    ' Cleanup failures are swallowed so that the error result describing the
                    ' original exception is still returned.
                    Try
                        FileUtil.DeleteFolder(strTempPathForDec, "復号一時フォルダ")
                    Catch
                    End Try
                End If
            Finally
                ' Runs on success, on failure and on the early validation return, so silent mode
                ' enabled for this call is turned off before the method returns.
                SilentModeManager.DisableSilentMode()
            End Try

            Return fukugoDataResult
        End Function

        ''' <summary>
        ''' 復号ツールの呼び出しのバリデーションチェック
        ''' </summary>
        ''' <param name="fukugoFile">復号対象の暗号化通知書類</param>
        ''' <param name="fukugoTempDirectoryPath">復号ファイルの出力先フォルダパス</param>
        ''' <param name="result">応答情報</param>
        ''' <returns>チェック結果</returns>
        Private Shared Function ValidateCallDecodeTool(ByVal fukugoFile As Stream,
                                                       ByVal fukugoTempDirectoryPath As String,
                                                       ByVal result As TorneLix.DensoSeikyuAPILibrary.ResultClass.FukugoResult) _
                                                        As Boolean

            ' The checks run in order and stop at the first failure; each check writes its own
            ' message into result, so the first failing check decides what the caller sees.
            If Not SilentModeManager.CheckSilentModeData(result, False, Nothing) Then
                Return False
            End If

            If Not Validate.ValidateFukugoFile(fukugoFile, result) Then
                Return False
            End If

            If Not Validate.ValidateFukugoTempDir(fukugoTempDirectoryPath, result) Then
                Return False
            End If

            Return True

        End Function

        ''' <summary>
        ''' 一時フォルダの作成
        ''' </summary>
        ''' <param name="systemTime">システム日時</param>
        ''' <returns>一時フォルダパス</returns>
        Private Shared Function CreateTemporarilyDirectory(ByVal systemTime As String) As String
            '※システムを利用しているユーザの環境変数[Temp]を呼び出す
            Dim strTempPathForDec = System.Environment.GetEnvironmentVariable("TEMP")

            ' Tempが無ければ終了
            If strTempPathForDec Is Nothing OrElse
                Not FileUtil.FolderExists(strTempPathForDec, "情報") Then
                Throw New DataAccessException(String.Format(LabeledEnumAttribute.GetLabel(MessageID.S1DSM1010E),
                                                            "一時フォルダ",
                                                            "環境変数[TEMP]に一時フォルダ名を正しく設定してください。"))
            End If

            '復号ツール用の一時フォルダのパスを設定
            strTempPathForDec = FileUtil.SetFolderNameBango(Path.Combine(strTempPathForDec, "DS_" & systemTime))

            ' Creates the folder at the path returned by FileUtil.SetFolderNameBango; every later
            ' step of the call writes into this path.
            FileUtil.CreateFolder(strTempPathForDec, "情報")
            Return strTempPathForDec
        End Function

        ''' <summary>
        ''' 復号対象の暗号化通知書類の保存
        ''' </summary>
        ''' <param name="strTempPathForDec">復号ファイル出力先の一時フォルダ</param>
        ''' <param name="systemTime">システム日時</param>
        ''' <param name="fukugoFile">復号対象の暗号化通知書類</param>
        ''' <returns>復号対象の暗号化通知書類を保存した一時作業フォルダパス</returns>
        Private Shared Function SaveDecodeFile(ByVal strTempPathForDec As String,
                                               ByVal systemTime As String,
                                               ByVal fukugoFile As Stream) _
                                                As String
            Dim encryptedBytes As Byte() = Nothing
            ' The stream is read in chunks until Read returns zero, and the chunks are gathered in
            ' a MemoryStream, so the whole document is held in memory before it is written to
            ' disk.
            Dim bytBuffer(32768) As Byte     ' 32KB バッファ

            ' 暗号化したファイルを1つに統合してデータに変換する。
            Using strReader As Stream = fukugoFile
                Using ms As New MemoryStream
                    Do
                        Dim intByteSize As Integer = strReader.Read(bytBuffer, 0, bytBuffer.Length)
                        If intByteSize <= 0 Then
                            Exit Do
                        End If

                        ms.Write(bytBuffer, 0, intByteSize)
                    Loop

                    encryptedBytes = ms.ToArray
                End Using
            End Using

            ' Saved as the timestamp plus .kcps inside the temp folder; this full path is the file
            ' the parameter file tells the tool to decrypt.
            Dim strEncFilePath As String = Path.Combine(strTempPathForDec, systemTime & ".kcps")
            FileUtil.CreateFile(strEncFilePath, encryptedBytes, "情報")

            Return strEncFilePath
        End Function

        ''' <summary>
        ''' 起動パラメタ（エラー情報出力先も含む）の作成
        ''' </summary>
        ''' <param name="strTempPathForDec">復号ファイル出力先の一時フォルダ</param>
        ''' <param name="strParamPath">起動パラメタファイル名(フルパス)</param>
        ''' <param name="strEncFilePath">復号対象の暗号化通知書類を保存したフルパス</param>
        ''' <param name="fukugoFolderPath">復号ファイル出力先フォルダ</param>
        Private Shared Sub CreateParamFile(ByVal strTempPathForDec As String,
                                           ByVal strParamPath As String,
                                           ByVal strEncFilePath As String,
                                           ByVal fukugoFolderPath As String)
            '起動パラメタファイル出力
            Dim strParam As New StringBuilder
            ' The parameter file has a root element with three children: the encrypted file path,
            ' the caller's output folder and the error-info file path. Each value goes through
            ' XmlUtil.ConvertEscapeString before it is placed between its tags.
            strParam.AppendLine("<起動パラメタ>")
            strParam.Append("<暗号化通知書類ファイル名>")
            strParam.Append(XmlUtil.ConvertEscapeString(strEncFilePath))
            strParam.AppendLine("</暗号化通知書類ファイル名>")
            strParam.Append("<復号化解凍先フォルダ>")
            strParam.Append(XmlUtil.ConvertEscapeString(fukugoFolderPath))
            strParam.AppendLine("</復号化解凍先フォルダ>")
            strParam.Append("<エラー情報出力先ファイル名>")
            strParam.Append(XmlUtil.ConvertEscapeString(Path.Combine(strTempPathForDec, "decryptErrorInfo.xml")))
            strParam.AppendLine("</エラー情報出力先ファイル名>")
            strParam.Append("</起動パラメタ>")

            XmlUtil.WriteXml(strParamPath, strParam.ToString())
        End Sub

        ''' <summary>
        ''' 復号ツールの起動
        ''' </summary>
        ''' <param name="strParamPath">起動パラメタファイル名(フルパス)</param>
        ''' <returns>実行結果</returns>
        Private Shared Function ExeDecodeTool(ByVal strParamPath As String) As Integer
            Try
                Using proc As New Process
                    ' The executable path is the registry value Path under this key. If that value
                    ' cannot be read or the process cannot start, the catch below runs.
                    proc.StartInfo.FileName = RegistryUtil.GetValue("SOFTWARE\kaigo\eSeikyuClient\S1CLOfficeDCPS", "Path")
                    proc.StartInfo.Arguments = GetDecodeToolArg(strParamPath)
                    proc.Start()
                    ' Blocks with no timeout until the tool exits, so CallDecodeTool does not
                    ' return while the tool is running.
                    proc.WaitForExit()
                    Return proc.ExitCode
                End Using
            Catch ex As Exception
                ' Any failure in this block, including a failed Start or wait, is rethrown as this
                ' DataAccessException without the inner exception; CallDecodeTool's catch then
                ' reports it as an Error result.
                Throw New DataAccessException("レジストリ値の取得エラー", False)
            End Try
        End Function

        ''' <summary>
        ''' 復号ツールの戻り値によって復号結果を設定する。
        ''' </summary>
        ''' <param name="strTempPathForDec">復号ファイル出力先の一時フォルダ</param>
        ''' <param name="intExitCode">復号ツール実行後の戻り値</param>
        ''' <param name="resultClass">アプリケーションに返却する結果クラス</param>
        Private Shared Sub SetResultCallDecodeTool(ByVal strTempPathForDec As String,
                                                   ByVal intExitCode As Integer,
                                                   ByVal resultClass As TorneLix.DensoSeikyuAPILibrary.ResultClass.FukugoResult)
            ' The message, the result code and the Success/Cancel/Error decision are set only when
            ' this file exists; otherwise the result fields keep their initial values. In both
            ' cases the temp folder, with its .kcps and parameter files, is deleted at the end. A
            ' throw before that point leaves deletion to CallDecodeTool's catch.
            Dim strErrorInfoPath As String = Path.Combine(strTempPathForDec, "decryptErrorInfo.xml")
            ' エラー情報ファイルがあれば読み込む
            If FileUtil.FileExists(strErrorInfoPath, "情報") Then
                ' Only the three keys below are read; a missing key leaves its result field as it
                ' was.
                Dim errorInfoDictionary As Dictionary(Of String, String) = XmlUtil.ReadXml(strErrorInfoPath)
                ' アプリケーションに返却するメッセージIDとメッセージを設定する
                If errorInfoDictionary.ContainsKey("エラーID") Then
                    resultClass.messageId = errorInfoDictionary.Item("エラーID")
                End If
                If errorInfoDictionary.ContainsKey("エラーメッセージ") Then
                    resultClass.message = errorInfoDictionary.Item("エラーメッセージ")
                End If
                ' The tool writes its whole result code here as 8 hex digits; the exit code may
                ' arrive cut to 8 bits (4096 as 0 on Linux), so it is used only when this is absent.
                If errorInfoDictionary.ContainsKey("処理結果") Then
                    ' Parsed as base 16. For example, 00001000 gives 4096, which means Success,
                    ' and 00000101 and 00000102 give 257 and 258, which mean Cancel. Non-hex text
                    ' throws FormatException, which ends in CallDecodeTool's catch as an Error
                    ' result.
                    intExitCode = Convert.ToInt32(errorInfoDictionary.Item("処理結果"), 16)
                End If
                ' Any code other than the listed ones maps to Error.
                If ((4096).Equals(intExitCode)) Then
                    'ToolがSuccessを返した場合
                    resultClass.result = [Enum].Result.Success
                ElseIf ((257).Equals(intExitCode) OrElse
                        (258).Equals(intExitCode)) Then
                    'ToolがCancelを返した場合
                    resultClass.result = [Enum].Result.Cancel
                Else
                    'ToolがErrorを返した場合
                    resultClass.result = [Enum].Result.Error
                End If

                ' エラー情報ファイルを削除する
                FileUtil.DeleteFile(strErrorInfoPath, "復号ツールエラー情報ファイル")
            End If

            ' 一時フォルダを削除する
            FileUtil.DeleteFolder(strTempPathForDec, "復号一時フォルダ")
        End Sub

        ''' <summary>
        ''' 復号ツールを起動する引数を返す
        ''' </summary>
        ''' <param name="strParamPath">起動パラメタファイル名(フルパス)</param>
        ''' <returns>復号ツールを起動する引数</returns>
        Private Shared Function GetDecodeToolArg(ByVal strParamPath As String) As String
            Dim STRDefaultArg As String = Nothing
            ' The parameter path is wrapped in double quotes so that a TEMP path containing spaces
            ' stays a single argument.
            Dim strArg As String = """" & strParamPath & """"

            ' サイレントモードフラグが true の場合、復号ツールの実行時引数に " /s" を末尾に付け足してサイレントモードで実行する。
            If SilentModeManager.silentModeFlag Then
                ' silentModeFlag is read here, before CallDecodeTool's Finally clears it; with the
                ' flag set, the argument is the quoted path followed by /s.
                STRDefaultArg = strArg & " /s"
            Else
                STRDefaultArg = strArg
            End If

            Return STRDefaultArg
        End Function
    End Class
End Namespace
