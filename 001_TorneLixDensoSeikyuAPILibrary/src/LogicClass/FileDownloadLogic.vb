' Downloads a named file from the billing service. It packs the file name, directory and update
' time into a linkage dictionary and sends it through NetworkLogic.CallSendShoriJoho with an
' extended timeout. GetShiteiFile is the shared step, which ManualLogic also uses, and it maps the
' response into a ShiteiFileDownloadResult through SetResultUtil. GetKoshinFile wraps it for the
' client directory: it validates the file name first, then copies the download result into an
' UpdateFileResult. Exceptions become Error results with S1DSM0001E.
Imports System.IO

Namespace LogicClass
    ''' <summary>
    ''' ファイルダウンロードを行うクラス
    ''' </summary>
    Public Class FileDownloadLogic

        '**********************************************************
        ' 定数
        '**********************************************************
        ' ディレクトリ名
        Const DIRECTORY_NAME As String = "client"
        ' 更新日時
        Const KOSHIN_NICHIJI As String = ""

        ''' <summary>
        ''' 指定したファイルを請求サービスから取得
        ''' </summary>
        ''' <param name="processName">処理名</param>
        ''' <param name="fileName">ファイル名</param>
        ''' <param name="directoryName">ディレクトリ名</param>
        ''' <param name="updateTime">更新日時</param>
        ''' <returns>指定ファイル取得結果クラス</returns>
        Friend Shared Function GetShiteiFile(ByVal processName As ProcessName,
                                             ByVal fileName As String,
                                             Optional ByVal directoryName As String = Nothing,
                                             Optional ByVal updateTime As String = Nothing) _
                                              As TorneLix.DensoSeikyuAPILibrary.ResultClass.ShiteiFileDownloadResult
            ' Filled either by SetResultUtil from the response or by the catch block, and returned
            ' in both cases instead of throwing.
            Dim res As New TorneLix.DensoSeikyuAPILibrary.ResultClass.ShiteiFileDownloadResult
            'レスポンス取得
            Try
                ' SettingDictionary is called for all three keys, whatever values the optional
                ' arguments hold.
                Dim jigyoshoRenkeiData As Dictionary(Of String, String) = CreateRenkeiDataUpdateGetShiteiFile(fileName,
                                                                                                              directoryName,
                                                                                                              updateTime)
                Dim response As NetworkLogic.Response = Nothing
                'ファイル取得は時間がかかるため、通信タイムアウト時間を特別に設定する
                response = NetworkLogic.CallSendShoriJoho(processName,
                                                          jigyoshoRenkeiData,
                                                          Nothing,
                                                          False,
                                                          False,
                                                          Nothing,
                                                          500000)

                'レスポンスセットアップ
                Dim setResultUtil As New SetResultUtil
                setResultUtil.SetResponseDataToResultClass(processName, response, res)
            Catch ex As Exception
                ' Covers exceptions from building the data, sending the request and mapping the
                ' response. GetShiteiFile does not call DisableSilentMode, so its callers do.
                res.result = [Enum].Result.Error
                res.messageId = MessageID.S1DSM0001E.ToString
                res.message = ErrorUtil.CallOutput(ex)
            End Try
            Return res
        End Function

        ''' <summary>
        ''' 指定ファイル取得用連携子データ生成
        ''' </summary>
        ''' <param name="fileName">ファイル名</param>
        ''' <param name="directoryName">ディレクトリ名</param>
        ''' <param name="updateTime">更新日時</param>
        ''' <returns>連携子データ</returns>
        Private Shared Function CreateRenkeiDataUpdateGetShiteiFile(ByVal fileName As String,
                                                                    ByVal directoryName As String,
                                                                    ByVal updateTime As String) As Dictionary(Of String, String)
            Dim jigyoshoRenkeiData As New Dictionary(Of String, String)
            'ファイル名
            NetworkLogic.SettingDictionary(jigyoshoRenkeiData, "fileMei", fileName)
            'ディレクトリ名
            NetworkLogic.SettingDictionary(jigyoshoRenkeiData, "directoryMei", directoryName)
            '更新日時
            NetworkLogic.SettingDictionary(jigyoshoRenkeiData, "koushinNichiji", updateTime)

            Return jigyoshoRenkeiData
        End Function

        ''' <summary>
        ''' 更新ファイル取得
        ''' </summary>
        ''' <param name="fileName">ファイル名</param>
        ''' <returns>更新ファイル結果クラス</returns>
        Public Shared Function GetKoshinFile(ByVal fileName As String) As TorneLix.DensoSeikyuAPILibrary.ResultClass.UpdateFileResult
            Dim updateFileResult As New TorneLix.DensoSeikyuAPILibrary.ResultClass.UpdateFileResult

            Try
                'バリデーションチェック
                If Not ValidateGetKoushinFile(fileName, updateFileResult) Then
                    ' The validation failure is already stored in updateFileResult; the Finally
                    ' block still disables silent mode on this return.
                    Return updateFileResult
                End If

                '指定ファイル取得
                Dim shiteiFileDownloadResult As TorneLix.DensoSeikyuAPILibrary.ResultClass.ShiteiFileDownloadResult = GetShiteiFile(ProcessName.KoushinFileDownload,
                                                          fileName, DIRECTORY_NAME, KOSHIN_NICHIJI)
                '結果設定
                SetResultGetKoshinFile(shiteiFileDownloadResult, updateFileResult)

            Catch ex As Exception
                updateFileResult.result = [Enum].Result.Error
                updateFileResult.messageId = MessageID.S1DSM0001E.ToString
                updateFileResult.message = ErrorUtil.CallOutput(ex)
            Finally
                ' Disables silent mode on every exit, including the early validation return,
                ' because GetShiteiFile leaves it as it is.
                SilentModeManager.DisableSilentMode()
            End Try

            Return updateFileResult

        End Function

        ''' <summary>
        ''' 更新ファイル取得のバリデーションチェック
        ''' </summary>
        ''' <param name="fileName">ファイル名</param>
        ''' <param name="result">更新ファイルダウンロード結果クラス</param>
        ''' <returns>チェック結果</returns>
        Private Shared Function ValidateGetKoushinFile(ByVal fileName As String, ByVal result As TorneLix.DensoSeikyuAPILibrary.ResultClass.UpdateFileResult) As Boolean

            ' Silent-mode data is checked before the file name, and the first failing check's
            ' message is the one returned.
            If Not SilentModeManager.CheckSilentModeData(result, False, Nothing) Then
                Return False
            End If

            If Not Validate.ValidateFileName(fileName, result) Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' 処理結果を結果クラスに設定
        ''' </summary>
        ''' <param name="shiteiFileDownloadResult">指定ファイルダウンロード結果クラス</param>
        ''' <param name="resultClass">（結果設定用の）更新ファイル取得結果クラス</param>
        Private Shared Sub SetResultGetKoshinFile(ByVal shiteiFileDownloadResult As TorneLix.DensoSeikyuAPILibrary.ResultClass.ShiteiFileDownloadResult, ByVal resultClass As TorneLix.DensoSeikyuAPILibrary.ResultClass.UpdateFileResult)
            With shiteiFileDownloadResult
                ' A straight field copy: file is the same Stream object the download produced, so
                ' disposing it is left to whoever receives the UpdateFileResult.
                resultClass.result = .result
                resultClass.messageId = .messageId
                resultClass.message = .message
                resultClass.file = .file
            End With
        End Sub
    End Class
End Namespace
