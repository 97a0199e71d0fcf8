' Checks one or more claim CSV files against a downloaded claim-information definition and, when
' they pass, hands them to NetworkLogic.SendSeikyuJoho for submission, then updates the session
' from the reply. Both public entry points lead into PrivateSendShomeiJoho; one of them checks a
' license code first. PrivateSendShomeiJoho validates the parameters, runs SendShomeiJohoCommon
' and turns silent mode off in its Finally block. CheckSeikyuJoho refreshes the local definition
' file through FileDownloadLogic and loads it into a shared dataset. CheckSeikyuFile then runs an
' ordered chain of per-file checks that stops at the first error and records the file, row and
' column. Four shared fields carry state between the files of one run and are reset at the start
' of each check run, while the service year-months, document-name counts and per-file data types
' gathered across files travel back to the send step.
Imports System.Globalization
Imports System.IO
Imports TorneLix.DensoSeikyuAPILibrary.ResultClass
Imports TorneLix.DensoSeikyuAPILibrary.Enum
Imports TorneLix.DataSetLibrary
Namespace LogicClass
''' <summary>
''' Every member is Shared, so all callers and all runs use the same fields declared below.
''' </summary>
Public Class SendShomeiLogic

    ''' <summary>
    ''' Passed to the download call as the update timestamp whenever the local file's timestamp
    ''' cannot be used, and passed as the definition file name by ReadSeikyuInfoFile when no local
    ''' file is listed.
    ''' </summary>
    Private Const KOSHIN_NICHIJI As String = ""

    '共通定数
    Private Const FILE_NAME As String = "SeikyuInfoDefinition"
    ''' <summary>
    ''' Directory argument passed to FileDownloadLogic.GetShiteiFile together with FILE_NAME.
    ''' </summary>
    Private Const DIRECTORY_NAME As String = "api"

    '請求情報処理定義関連定数
    Private Const TEST_SEIKYU As String = "*TEST*"
    ''' <summary>
    ''' These three values are the states of fileKanriNoTestFlag: 2 while no file has been read,
    ''' then 1 or 0 as fixed by the first file; the final state is returned as seikyuKubun.
    ''' </summary>
    Private Const SEIKYU_KUBUN_TEST As String = "1"
    Private Const SEIKYU_KUBUN_HONBAN As String = "0"
    Private Const SEIKYU_KUBUN_SHOKI As String = "2"

    ''' <summary>
    ''' Minimum row count: one control record, at least one data record and one end record.
    ''' </summary>
    Private Const MIN_COUNT As Integer = 3

    ''' <summary>
    ''' Expected column 1 values for the first row, for every row in between, and for the last row.
    ''' </summary>
    Private Const FIRST_RECORD As String = "1"
    Private Const MID_RECORD As String = "2"
    Private Const LAST_RECORD As String = "3"

    ''' <summary>
    ''' Exact column count the control record must have; the later control checks index up to column
    ''' 12 and rely on this.
    ''' </summary>
    Private Const CONTROL_RECORD_COUNT As Integer = 12

    ''' <summary>
    ''' Definition record-kind code meaning a data record has no record-kind column of its own; such
    ''' rows are looked up with this code instead of their column 4.
    ''' </summary>
    Private Const RECORD_SHUBETSU_ZERO As String = "0"

    ''' <summary>
    ''' KomokuDef.Hissu is compared to this text exactly, so only the string True makes a blank item
    ''' an error.
    ''' </summary>
    Private Const REQUIRED_STRING As String = "True"

    ''' <summary>
    ''' Column numbers are 1-based as reported in errors, and each use subtracts 1 to index the
    ''' field array. Columns 1 to 12 here address the control record (column 1 is also every row's
    ''' record kind), and the last two address data records.
    ''' </summary>
    Private Const RECORD_SHUBETSU_COLUMN_NO As Integer = 1
    Private Const DATA_SHUBETSU_COLUMN_NO As Integer = 5
    Private Const JIGYOSHI_BANGO_COLUMN_NO As Integer = 8
    Private Const SHORI_TAISHO_NENGETSU_COLUMN_NO As Integer = 11
    Private Const FILE_KANRI_NO_COLUMN_NO As Integer = 12
    Private Const KOKAN_JOHO_SHIKIBETSU_NO_COLUMN_NO As Integer = 3
    Private Const RECORD_SHUBETSU_CODE_COLUMN_NO As Integer = 4

    ''' <summary>
    ''' Row 1 of the CSV holds the control record.
    ''' </summary>
    Private Const CONTROL_RECORD_ROW_NO As Integer = 1

    ''' <summary>
    ''' Replaced with a fresh instance at the start of every CheckSeikyuJoho run and then loaded by
    ''' ReadSeikyuInfoFile; every definition lookup in the checks reads from it.
    ''' </summary>
    Private Shared seikyuInfoDefinitionDataSet As New SeikyuInfoDefinitionDataSet   '請求情報定義Definitionデータセット

    ''' <summary>
    ''' Processing year-month taken from the first file's control record; later files must match it.
    ''' Nothing means no file has been read yet in this run.
    ''' </summary>
    Private Shared fieldShoriTaishoNengetsu As String = Nothing
    Private Shared fileKanriNoTestFlag As String = SEIKYU_KUBUN_SHOKI
    ''' <summary>
    ''' Data type from the control record of the file currently being checked. CheckGetDataShubetsu
    ''' sets it, and the data-record checks and SetDataShubetsuDictionary read it for the same file.
    ''' </summary>
    Private Shared fieldFileDataShubetsu As String = Nothing

    ''' <summary>
    ''' 請求情報照合チェックを行い、照合チェック及び電子証明書情報送信処理を行う。
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function SendShomeiJoho(ByVal jigyoshoNo As String, ByVal todofukenNo As String, ByVal soshinFilePath As String, Optional ByVal userId As String = Nothing, Optional ByVal userIdDisableFlag As Boolean = False) As ShomeiSoshinResult

        ' Passes no version and turns the version check off, so neither the license check nor
        ' version validation applies on this path.
        Return PrivateSendShomeiJoho(jigyoshoNo, todofukenNo, soshinFilePath, userId, userIdDisableFlag, Nothing, False)

    End Function

    ''' <summary>
    ''' A-3-2
    ''' 照合チェック・電子証明書送信処理を行う。
    ''' </summary>
    ''' <param name="jigyoshoNo">A-3-2-1</param>
    ''' <param name="todofukenNo">A-3-2-2</param>
    ''' <param name="soshinFilePath">A-3-2-3</param>
    ''' <param name="userId">A-3-2-4</param>
    ''' <param name="userIdDisableFlag">A-3-2-5</param>
    ''' <param name="version">A-3-2-6</param>
    ''' <param name="code">A-3-2-7</param>
    ''' <returns>A-3-2-8</returns>
    ''' <remarks></remarks>
    Public Shared Function SendShomeiJohoHaveCliantInfo(ByVal jigyoshoNo As String, ByVal todofukenNo As String, ByVal soshinFilePath As String, ByVal version As String, ByVal code As String, Optional ByVal userId As String = Nothing, Optional ByVal userIdDisableFlag As Boolean = False) As ShomeiSoshinResult
        ' On a license failure this object is filled by the check itself and returned as it is.
        Dim resultClass As New ShomeiSoshinResult

        ' Only the license check sits inside this Try, and an exception from it becomes system
        ' error S1DSM0001E. Both failure paths turn silent mode off here because
        ' PrivateSendShomeiJoho, which would otherwise do it, is never reached.
        Try
            'A-3-2-7
            If Not LicenseConfirmation(code, resultClass) Then
                'A-3-2-8                
                SilentModeManager.DisableSilentMode()
                Return resultClass
            End If
        Catch ex As Exception
            'システムエラー時
            resultClass.result = Result.Error
            resultClass.messageId = MessageID.S1DSM0001E.ToString
            resultClass.message = ErrorUtil.CallOutput(ex)
            'A-3-2-8

            SilentModeManager.DisableSilentMode()
            Return resultClass
        End Try

        ' The version check is switched on for this entry point, so ValidateVersionBango runs on
        ' version.
        Return PrivateSendShomeiJoho(jigyoshoNo, todofukenNo, soshinFilePath, userId, userIdDisableFlag, version, True)
    End Function

    'A-9
    ''' <summary>
    ''' ライセンスの認証を行う
    ''' </summary>
    ''' <param name="hash">A-9-1</param>
    ''' <param name="resultClass">A-9-2</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function LicenseConfirmation(ByVal hash As String, ByVal resultClass As ShomeiSoshinResult) As Boolean
        'A-9-3
        If Not Validate.ValidateHashCode(hash, "1a18a35e38be42cbd0a0bc5b998c91c86286ea42351c4b4954f11ffb0148187c", resultClass) Then
            ' resultClass is passed to the validator so that it can record the failure; this
            ' method only turns the outcome into a Boolean.
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 照合チェック・電子証明書送信処理を行う
    ''' </summary>
    ''' <param name="jigyoshoNo"></param>
    ''' <param name="todofukenNo"></param>
    ''' <param name="soshinFilePath"></param>
    ''' <param name="userId"></param>
    ''' <param name="userIdDisableFlag"></param>
    ''' <param name="version"></param>
    ''' <param name="versionCheckFlag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function PrivateSendShomeiJoho(ByVal jigyoshoNo As String, ByVal todofukenNo As String, ByVal soshinFilePath As String, Optional ByVal userId As String = Nothing, Optional ByVal userIdDisableFlag As Boolean = False, Optional ByVal version As String = Nothing, Optional ByVal versionCheckFlag As Boolean = False) As ShomeiSoshinResult
        ' Once validation passes, this is replaced by the object returned from
        ' SendShomeiJohoCommon; on earlier exits this instance carries the validation or system
        ' error.
        Dim resultClass As New ShomeiSoshinResult

        Try
            '送信ファイルパス
            '0～複数
            Dim soshinFilePathList As New List(Of String)
            ' The single argument is wrapped in a list because every check and the send call below
            ' work on a list of paths. A Nothing path still becomes one element and is left to the
            ' path validators.
            soshinFilePathList.Add(soshinFilePath)

            ' Parameter validation runs before any file is read or downloaded. Its first failure
            ' returns at once, and the Finally block still turns silent mode off.
            If Not ValidateSendShomeiJoho(jigyoshoNo, todofukenNo, soshinFilePathList, version, userId, versionCheckFlag, resultClass) Then
                Return resultClass
            End If


            '照合チェック・電子証明書送信処理を実行
            resultClass = SendShomeiJohoCommon(jigyoshoNo, todofukenNo, soshinFilePathList, userId, userIdDisableFlag, version)

        Catch ex As Exception
            'システムエラー時
            resultClass.result = Result.Error
            ' Any exception from validation, the definition download, file reading or sending
            ' lands here as S1DSM0001E with ErrorUtil's text. This includes the
            ' DataAccessException from ReadSeikyuInfoFile.
            resultClass.messageId = MessageID.S1DSM0001E.ToString
            resultClass.message = ErrorUtil.CallOutput(ex)
        Finally
            '無人モードをOFFに設定
            SilentModeManager.DisableSilentMode()
        End Try


        Return resultClass

    End Function

    ''' <summary>
    ''' 入力パラメータのチェックを行う
    ''' </summary>
    ''' <param name="jigyoshoNo"></param>
    ''' <param name="todofukenNo"></param>
    ''' <param name="soshinFilePathList"></param>
    ''' <param name="version"></param>
    ''' <param name="userId"></param>
    ''' <param name="versionCheckFlag"></param>
    ''' <param name="result"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ValidateSendShomeiJoho(ByVal jigyoshoNo As String, ByVal todofukenNo As String, ByVal soshinFilePathList As List(Of String), ByVal version As String, ByVal userId As String, ByVal versionCheckFlag As Boolean, ByVal result As ShomeiSoshinResult) As Boolean
        '無人モードチェック
        If Not SilentModeManager.CheckSilentModeData(result, True, userId) Then
            ' Silent-mode data is checked first, with userId. Each validator receives result, and
            ' the first one to fail ends the method, so the later checks never run.
            Return False
        End If

        '事業所番号のチェック
        If Not Validate.ValidateJigyoshoBango(jigyoshoNo, result, True, Nothing, False) Then
            Return False
        End If

        '請求先都道府県番号のチェック
        If Not Validate.ValidateSeikyusakiTodohukenBango(todofukenNo, result, True, Nothing, False) Then
            Return False
        End If

        '送信ファイルパスのチェック
        '1件以上の存在チェックを実施する
        If Not Validate.ValidateSoshinFilePathList(soshinFilePathList, result) Then
            Return False
        End If

        '0件以上(Nullを含む)ファイルパス重複・存在チェックの実施を実行する
        For Each soshinFilePath In soshinFilePathList
            ' Each path is checked in list order; with the single-element list built by
            ' PrivateSendShomeiJoho this loop runs once.
            If Not Validate.ValidateSoshinFilePath(soshinFilePath, result) Then
                Return False
            End If
        Next

        ' Only SendShomeiJohoHaveCliantInfo sets this flag, so the version number is ignored on
        ' the plain entry point.
        If versionCheckFlag Then
            'バージョン番号のチェック
            If Not Validate.ValidateVersionBango(version, result) Then
                Return False
            End If
        End If

        'ユーザーID(任意)のチェック
        If Not Validate.ValidateUserID(userId, result) Then
            ' userId is optional, and ValidateUserID is called even when it is Nothing.
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 照合チェック・電子証明書送信処理を実行する
    ''' </summary>
    ''' <param name="jigyoshoNo"></param>
    ''' <param name="todofukenNo"></param>
    ''' <param name="soshinFilePathList"></param>
    ''' <param name="userId"></param>
    ''' <param name="userIdDisableFlag"></param>
    ''' <param name="version"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SendShomeiJohoCommon(ByVal jigyoshoNo As String, ByVal todofukenNo As String, ByVal soshinFilePathList As List(Of String), Optional ByVal userId As String = Nothing, Optional ByVal userIdDisableFlag As Boolean = False, Optional ByVal version As String = Nothing) As ShomeiSoshinResult
        ' Filled either from the check result on failure or from the send result after sending,
        ' never from both.
        Dim result As New ShomeiSoshinResult

        '請求情報照合チェック
        Dim checkSeikyuJohoResult As SeikyuuJouhouCheckResult = CheckSeikyuJoho(jigyoshoNo, soshinFilePathList)
        ' The helper returns True on a check error, the opposite polarity of
        ' SetResultCheckSeikyuJohoErrorShiteiFileDownload. It copies the error and its file, row
        ' and column info into result.
        If SetResultSendShomeiJohoErrorSeikyuJoho(checkSeikyuJohoResult, result) Then
            Return result
        End If

        '早期リターン処理用に保持していた値を格納
        Dim shoriTaishoNengetsu As String = checkSeikyuJohoResult.shoriTaishoNengetsu
        Dim seikyuKubun As String = checkSeikyuJohoResult.seikyuKubun
        Dim serviceTeikyoNengetsuList As List(Of String) = checkSeikyuJohoResult.serviceTeikyoNengetsuList
        Dim shoruiMeiCountDic As Dictionary(Of String, Integer) = checkSeikyuJohoResult.shoruiMeiCountDic
        Dim dataShubetsuHaveDic As Dictionary(Of String, List(Of String)) = checkSeikyuJohoResult.dataShubetsuHaveDic

        '電子証明書の送信を行う
        Dim sendSeikyuJohoResult As SendResultData = NetworkLogic.SendSeikyuJoho(jigyoshoNo, todofukenNo, soshinFilePathList, shoriTaishoNengetsu, seikyuKubun, serviceTeikyoNengetsuList, shoruiMeiCountDic, dataShubetsuHaveDic, userId, userIdDisableFlag, version)

        '取得したログイン情報でセッションを更新
        UpdateSessionData(sendSeikyuJohoResult)

        ' The session has already been updated from the same reply. This step copies the outcome,
        ' message and arrival data whatever the result code is.
        SetResultSendShomeiJoho(sendSeikyuJohoResult, result)

        Return result
    End Function

    ''' <summary>
    ''' Returns True when the check failed; only then are the result code, message and error
    ''' location copied.
    ''' </summary>
    Private Shared Function SetResultSendShomeiJohoErrorSeikyuJoho(ByVal seikyuuJouhouCheckResult As SeikyuuJouhouCheckResult, ByVal resultClass As ShomeiSoshinResult) As Boolean
        Dim isErr As Boolean = False
        If Not seikyuuJouhouCheckResult.result = Result.Success Then
            With seikyuuJouhouCheckResult
                resultClass.result = .result
                resultClass.messageId = .messageId
                resultClass.message = .message

                resultClass.seikyuCheckErrorInfo = .seikyuCheckErrorInfo
            End With
            isErr = True
        End If

        Return isErr
    End Function

    ''' <summary>
    ''' A session is created from the returned credentials unless the reply is neither success nor
    ''' form error and carries a login error. Only that case clears the session for the returned
    ''' user.
    ''' </summary>
    Private Shared Sub UpdateSessionData(ByVal sendSeikyuJohoResult As SendResultData)
        'ログイン成功、失敗(形式エラー以外)以外の場合、ログインエラーの為、セッションをクリアする
        If sendSeikyuJohoResult.result = Result.Success OrElse sendSeikyuJohoResult.result = Result.FormError OrElse Not sendSeikyuJohoResult.HasLoginError Then
            SessionManager.CreateSession(sendSeikyuJohoResult.userID, sendSeikyuJohoResult.password)
        Else
            SessionManager.ClearSession(sendSeikyuJohoResult.userID)
        End If
    End Sub

    ''' <summary>
    ''' Maps the reply's arriveNo and arriveDate to totatsuNo and totatsuNichiji; every field is
    ''' copied whatever the result code is.
    ''' </summary>
    Private Shared Sub SetResultSendShomeiJoho(ByVal sendSeikyuJohoResult As SendResultData, ByVal resultClass As ShomeiSoshinResult)
        With sendSeikyuJohoResult
            resultClass.result = .result
            resultClass.messageId = .messageId
            resultClass.message = .message

            resultClass.totatsuNo = .arriveNo
            resultClass.totatsuNichiji = .arriveDate
        End With
    End Sub

    ''' <summary>
    ''' 請求情報照合チェックを行う
    ''' </summary>
    ''' <param name="jigyoshoNo"></param>
    ''' <param name="soshinFilePathList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function CheckSeikyuJoho(ByVal jigyoshoNo As String, ByVal soshinFilePathList As List(Of String)) As SeikyuuJouhouCheckResult
        Dim result As New SeikyuuJouhouCheckResult

        ' All shared state is reset before anything else, so values from an earlier run cannot
        ' leak into this run's cross-file comparisons.
        seikyuInfoDefinitionDataSet = New SeikyuInfoDefinitionDataSet
        fieldShoriTaishoNengetsu = Nothing
        fileKanriNoTestFlag = SEIKYU_KUBUN_SHOKI
        fieldFileDataShubetsu = Nothing

        '送信ファイルパスのチェック
        If Not ValidateSendShomeiJoho(soshinFilePathList, result) Then
            ' Missing files stop the run before any definition download is attempted.
            Return result
        End If

        '請求情報定義ファイルは複数存在するケースを含めて想定しているため*つけてます。
        'このロジックの場合、該当するファイルが複数存在する可能性あり
        Dim seikyuInfoFileList As IList(Of String) = GetSeikyuInfoFileList()
        '請求情報定義更新日時
        '請求情報定義ファイルリストが1件でない場合、空文字で指定して最新のファイルを取得する
        Dim koushinNichiji As String = GetSeikyuInfoKoushinNichiji(seikyuInfoFileList)

        '指定ファイル取得アクセスポイント呼び出し（請求情報定義ファイル）
        Dim shiteiFileDownloadResult As ShiteiFileDownloadResult = FileDownloadLogic.GetShiteiFile(ProcessName.SeikyuuJouhouTeigiFileShutoku, FILE_NAME, DIRECTORY_NAME, koushinNichiji)
        ' A failed download copies its result and message and ends the check. No local file is
        ' deleted in that case, because SaveSeikyuInfoFile is not reached.
        If Not SetResultCheckSeikyuJohoErrorShiteiFileDownload(shiteiFileDownloadResult, result) Then
            Return result
        End If

        ' Saving must come before reading, because ReadSeikyuInfoFile lists the folder again and
        ' loads the first file it finds.
        SaveSeikyuInfoFile(shiteiFileDownloadResult, seikyuInfoFileList)
        ReadSeikyuInfoFile()

        '送信ファイルのチェックを行う
        Return CheckSeikyuFile(jigyoshoNo, soshinFilePathList)

    End Function

    ''' <summary>
    ''' 入力パラメータのチェックを行う
    ''' </summary>
    ''' <param name="soshinFilePathList"></param>
    ''' <param name="result"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ValidateSendShomeiJoho(ByVal soshinFilePathList As List(Of String), ByVal result As SeikyuuJouhouCheckResult) As Boolean
        '0件以上(Nullを含む)ファイルパスの存在チェックを実施する
        For Each soshinFilePath In soshinFilePathList
            ' Only existence is checked here; parameter validation has already run the path checks
            ' on the same list.
            If Not Validate.ValidateExistFilePath(soshinFilePath, result) Then
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Lists local definition files whose names start with FILE_NAME. Both the timestamp lookup and
    ''' the reader use this listing.
    ''' </summary>
    Private Shared Function GetSeikyuInfoFileList() As IList(Of String)
        '請求情報定義ファイル情報のファイル名リスト
        Return FileUtil.GetFiles(ConstPath.GCstrSettingDataFolder, FILE_NAME & "*", "情報", True)
    End Function

    ''' <summary>
    ''' The returned value is passed to GetShiteiFile as the update timestamp of the locally held
    ''' definition.
    ''' </summary>
    Private Shared Function GetSeikyuInfoKoushinNichiji(ByVal fileList As IList(Of String)) As String
        Dim koushinNichiji As String = Nothing

        '請求情報定義ファイル情報のファイル数が1でない場合、空文字を設定して最新のファイルを取得する
        If Not fileList.Count = 1 Then
            ' Zero files and several files both fall back to KOSHIN_NICHIJI, since no single
            ' timestamp can be read.
            koushinNichiji = KOSHIN_NICHIJI
        Else
            '取得ファイル名のフォーマット(更新日時)が正常か判定
            '  正常：該当ファイルの更新日時を指定する
            '  異常：最新のファイルを取得する

            '更新日時取得
            '・[取得ファイル名]‐[拡張子]の末尾14文字→[更新日時]として判定
            koushinNichiji = Right(Path.GetFileNameWithoutExtension(fileList(0)), 14)
            ' Takes the last 14 characters of the name without its extension. SaveSeikyuInfoFile
            ' writes names that end in an underscore plus the update time as yyyyMMddHHmmss, so a
            ' file it saved yields exactly that stamp. A shorter name, or one without such an
            ' ending, fails the parse below.
            Dim koushinDate As DateTime
            ' The format is all digits and DateTimeStyles.None allows no padding, so only exactly
            ' 14 digits forming a valid date and time pass.
            If Not DateTime.TryParseExact(koushinNichiji, "yyyyMMddHHmmss", Nothing, DateTimeStyles.None, koushinDate) Then
                'フォルダへ配置されているファイルの[更新日時]が日時でない場合、空文字を設定して最新のファイルを取得する
                koushinNichiji = KOSHIN_NICHIJI
            End If
        End If

        Return koushinNichiji

    End Function

    ''' <summary>
    ''' Returns True on success, unlike SetResultSendShomeiJohoErrorSeikyuJoho, which returns True
    ''' on error; a failure copies the result code, messageId and message.
    ''' </summary>
    Private Shared Function SetResultCheckSeikyuJohoErrorShiteiFileDownload(ByVal shiteiFileDownloadResult As ShiteiFileDownloadResult, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        Dim isSuccess As Boolean
        If Not shiteiFileDownloadResult.result = Result.Success Then
            With shiteiFileDownloadResult
                resultClass.result = .result
                resultClass.messageId = .messageId
                resultClass.message = .message
            End With
            isSuccess = False
        Else
            isSuccess = True
        End If

        Return isSuccess
    End Function

    ''' <summary>
    ''' 請求情報を保持する庶務フォルダへ配置されている請求情報ファイルを削除し、請求情報ファイルをするファイルに保存する
    ''' </summary>
    ''' <param name="shiteiFileDownloadResult"></param>
    ''' <param name="fileList"></param>
    ''' <remarks></remarks>
    Private Shared Sub SaveSeikyuInfoFile(ByVal shiteiFileDownloadResult As ShiteiFileDownloadResult, ByVal fileList As IList(Of String))
        ' When the download returns no file stream, the local files are left untouched and the
        ' existing copy is what ReadSeikyuInfoFile loads.
        If Not shiteiFileDownloadResult.file Is Nothing Then
            If fileList.Count > 0 Then
                ' Every listed local copy is deleted before the new one is written, so
                ' ReadSeikyuInfoFile, which reads the first listed file, picks up the new copy.
                For Each item In fileList
                    FileUtil.DeleteFile(item, "情報")
                Next
            End If

            Dim fileData() As Byte = Nothing
            ' An array bound of 32768 gives 32769 bytes. The loop copies the download stream into
            ' memory chunk by chunk until Read returns 0.
            Dim buff(32768) As Byte
            Using fileStream As Stream = shiteiFileDownloadResult.file
                Using ms As New MemoryStream
                    While True
                        Dim readSize As Integer = fileStream.Read(buff, 0, buff.Length)
                        If readSize <= 0 Then
                            'EOF
                            Exit While
                        End If
                        ms.Write(buff, 0, readSize)
                    End While

                    fileData = ms.ToArray()
                End Using
            End Using

            Dim nameTemp As String = shiteiFileDownloadResult.fileName
            ' Comparing updateDate to Nothing tests for the DateTime default. When set, the date
            ' is inserted before the extension as an underscore plus 14 digits, so a downloaded
            ' name A.ext becomes A_ followed by the digits and .ext.
            If Not shiteiFileDownloadResult.updateDate = Nothing Then
                nameTemp = System.IO.Path.GetFileNameWithoutExtension(nameTemp) & "_" & shiteiFileDownloadResult.updateDate.ToString("yyyyMMddHHmmss") & System.IO.Path.GetExtension(nameTemp)
            End If

            ' The extension is stripped again here, so the saved name ends with the 14-digit stamp
            ' that GetSeikyuInfoKoushinNichiji reads on the next run.
            FileUtil.CreateFileEnc(Path.Combine(ConstPath.GCstrSettingDataFolder, System.IO.Path.GetFileNameWithoutExtension(nameTemp)), fileData, "情報")
        End If
    End Sub

    Private Shared Sub ReadSeikyuInfoFile()

        ' The folder is listed again after SaveSeikyuInfoFile, so this listing sees the newly
        ' written file when one was saved.
        Dim fileList As IList(Of String) = GetSeikyuInfoFileList()
        Dim seikyuInfoDefinitionFileName As String = Nothing
        '請求情報定義ファイル情報のファイル数が0の場合、空文字で設定
        If fileList.Count = 0 Then
            seikyuInfoDefinitionFileName = KOSHIN_NICHIJI
        Else
            '請求情報定義ファイル情報のファイルが存在する場合、請求情報定義ファイル情報の最初の値で設定
            seikyuInfoDefinitionFileName = Path.GetFileName(fileList(0))
        End If

        '請求情報定義データセットを読み込む
        Dim seikyuInfoDataSet As SeikyuInfoDataSet = New SeikyuInfoDataSet(seikyuInfoDefinitionDataSet, seikyuInfoDefinitionFileName)
        ' The shared dataset is handed to SeikyuInfoDataSet, and every check that follows queries
        ' it. A False return becomes a DataAccessException, which PrivateSendShomeiJoho turns into
        ' a system error.
        Dim isLoaded As Boolean = seikyuInfoDataSet.ReadXML()
        If Not isLoaded Then
            Throw New DataAccessException("請求情報定義ファイルの読み込みに失敗しました", False)
        End If

    End Sub

    ''' <summary>
    ''' Runs the per-file checks in a fixed order in which each step relies on the earlier ones. At
    ''' least three rows must exist before row 1 is indexed, and twelve control columns before
    ''' control fields are read. The data type is stored before data rows are matched, and column
    ''' counts are verified before CheckDataRecordKomoku indexes items.
    ''' </summary>
    Private Shared Function CheckSeikyuFile(ByVal jigyoshoBango As String, ByVal soshinFilePathList As List(Of String)) As SeikyuuJouhouCheckResult
        Dim resultClass As New SeikyuuJouhouCheckResult

        ' These three collections accumulate across all files and are returned only when every
        ' file passes.
        Dim serviceTeikyoNengetsuList As List(Of String) = New List(Of String)
        Dim shoruiMeiCountDic As New Dictionary(Of String, Integer)
        Dim dataShubetsuHaveDic As New Dictionary(Of String, List(Of String))

        For Each soshinFilePath In soshinFilePathList

            ' Encoding is checked first, so a file that is not Shift_JIS is rejected before any
            ' CSV parsing.
            If Not CheckIsShiftJIS(soshinFilePath, resultClass) Then
                Return resultClass
            End If

            '送信ファイルのCSVデータ化
            Dim csvList As List(Of String()) = CsvUtil.GetCSVFileData(soshinFilePath)

            If Not CheckFileForm(csvList, soshinFilePath, resultClass) Then
                Return resultClass
            End If

            '制御レコードのチェックを行う
            If Not CheckControlRecordCount(csvList(CONTROL_RECORD_ROW_NO - 1), soshinFilePath, resultClass) Then
                Return resultClass
            End If

            '制御レコード項目のチェックを行う
            If Not CheckControlRecordKomoku(csvList(CONTROL_RECORD_ROW_NO - 1), soshinFilePath, jigyoshoBango, resultClass) Then
                Return resultClass
            End If

            'データレコード行数のチェックを行う
            '１つのファイルに１～複数のデータレコードが設定されていることを想定する
            If Not CheckDataRecordForm(csvList, soshinFilePath, resultClass) Then
                Return resultClass
            End If

            '請求情報定義ファイル情報にて、必須性、桁数チェックを行う
            If Not CheckDataRecordKomoku(csvList, soshinFilePath, serviceTeikyoNengetsuList, resultClass) Then
                Return resultClass
            End If

            ' Runs only after every check on this file has passed, using the data type that
            ' CheckGetDataShubetsu stored for it.
            SetDataShubetsuDictionary(soshinFilePath, shoruiMeiCountDic, dataShubetsuHaveDic)
        Next

        ' Reached only when all files pass. It copies the shared processing year-month and
        ' test/production flag along with the gathered collections.
        SetResultCheckSeikyuFile(shoruiMeiCountDic, serviceTeikyoNengetsuList, dataShubetsuHaveDic, resultClass)

        Return resultClass
    End Function

    ''' <summary>
    ''' replaceStr fills the {0} placeholder in the message label, for example "12" in
    ''' CheckControlRecordCount. An omitted row or column becomes 0.
    ''' </summary>
    Private Shared Sub SetResult(ByVal resultClass As SeikyuuJouhouCheckResult, ByVal errorCode As MessageID, ByVal soshinFilePath As String, Optional ByVal replaceStr As String = Nothing, Optional ByVal rowNo As Integer = Nothing, Optional ByVal columnNo As Integer = Nothing)
        ' Every check failure goes through here, so the result code is always Error, with the file
        ' path and an optional 1-based row and column as the location.
        Dim seikyuCheckErrorInfo As New SeikyuCheckErrorInfo
        With seikyuCheckErrorInfo
            .filePath = soshinFilePath
            .rowNo = rowNo
            .columnNo = columnNo
        End With
        resultClass.result = Result.Error
        resultClass.messageId = errorCode.ToString
        ' The label attached to the MessageID value is the format string; when replaceStr is
        ' Nothing, the placeholder is filled with an empty string.
        resultClass.message = String.Format(LabeledEnumAttribute.GetLabel(errorCode), replaceStr)
        resultClass.seikyuCheckErrorInfo = seikyuCheckErrorInfo
    End Sub

    ''' <summary>
    ''' 符号化方式判定
    ''' </summary>
    ''' <param name="soshinFilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function CheckIsShiftJIS(ByVal soshinFilePath As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        '符号化方式判定
        If Not CsvUtil.IsShiftJIS(soshinFilePath) Then
            '符号化方式がShiftjisでない
            SetResult(resultClass, MessageID.S1DSM4013E, soshinFilePath)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Puts the final values of the shared fields into the result, so fileKanriNoTestFlag becomes
    ''' seikyuKubun: 1 for test, 0 for production.
    ''' </summary>
    Private Shared Sub SetResultCheckSeikyuFile(ByVal shoruiMeiCountDic As Dictionary(Of String, Integer), ByVal serviceTeikyoNengetsuList As List(Of String), ByVal dataShubetsuHaveDic As Dictionary(Of String, List(Of String)), ByVal resultClass As SeikyuuJouhouCheckResult)
        resultClass.result = Result.Success
        resultClass.shoriTaishoNengetsu = fieldShoriTaishoNengetsu
        resultClass.seikyuKubun = fileKanriNoTestFlag
        resultClass.shoruiMeiCountDic = shoruiMeiCountDic
        resultClass.serviceTeikyoNengetsuList = serviceTeikyoNengetsuList
        resultClass.dataShubetsuHaveDic = dataShubetsuHaveDic
    End Sub

    ''' <summary>
    ''' Rows are counted before record kinds are checked, so CheckRecordShubetsu always sees a first
    ''' row and a separate last row.
    ''' </summary>
    Private Shared Function CheckFileForm(ByVal csvList As List(Of String()), ByVal soshinFilePath As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean

        '送信ファイルの形式エラー（行数）
        ' ファイルの行数が 3行未満
        If Not CheckRecordCount(csvList, soshinFilePath, resultClass) Then
            Return False
        End If

        '送信ファイルの形式エラー（レコード種別のチェック）
        If Not CheckRecordShubetsu(csvList, soshinFilePath, resultClass) Then
            Return False
        End If

        Return True

    End Function

    Private Shared Function CheckRecordCount(ByVal csvList As List(Of String()), ByVal soshinFilePath As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        ' A file with only a control row and an end row has 2 rows, so it fails with S1DSM4001E
        ' and no row or column.
        If csvList.Count < MIN_COUNT Then
            SetResult(resultClass, MessageID.S1DSM4001E, soshinFilePath)
            Return False
        End If
        Return True
    End Function

    Private Shared Function CheckRecordShubetsu(ByVal csvList As List(Of String()), ByVal soshinFilePath As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        '1行目に制御レコードであることのチェック（レコード種別が'1'であること）
        '２行目～最終行ひとつ前までがデータレコードであることのチェック（レコード種別が'2'であること）
        '最終行のレコード種別が'3'であることのチェック
        Dim rowNo As Integer = 0
        ' Field index 0 is read in every row, including the end record.
        Dim columnNo As Integer = RECORD_SHUBETSU_COLUMN_NO - 1
        ' With 4 rows, row 1 must hold 1, rows 2 and 3 must hold 2, and row 4 must hold 3. The
        ' first mismatch reports its 1-based row and column 1 with S1DSM4002E.
        For i As Integer = 0 To csvList.Count - 1
            rowNo = i + 1
            If i = 0 Then
                If Not csvList(i)(columnNo) = FIRST_RECORD Then
                    SetResult(resultClass, MessageID.S1DSM4002E, soshinFilePath, Nothing, rowNo, RECORD_SHUBETSU_COLUMN_NO)
                    Return False
                End If
            ElseIf i = csvList.Count - 1 Then
                If Not csvList(i)(columnNo) = LAST_RECORD Then
                    SetResult(resultClass, MessageID.S1DSM4002E, soshinFilePath, Nothing, rowNo, RECORD_SHUBETSU_COLUMN_NO)
                    Return False
                End If
            Else
                If Not csvList(i)(columnNo) = MID_RECORD Then
                    SetResult(resultClass, MessageID.S1DSM4002E, soshinFilePath, Nothing, rowNo, RECORD_SHUBETSU_COLUMN_NO)
                    Return False
                End If
            End If
        Next

        Return True
    End Function

    Private Shared Function CheckControlRecordCount(ByVal controlRecord As String(), ByVal soshinFilePath As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        ' The count must be exactly 12, not merely at least 12, and the expected count fills the
        ' message placeholder.
        If Not controlRecord.Count = CONTROL_RECORD_COUNT Then
            SetResult(resultClass, MessageID.S1DSM4004E, soshinFilePath, CONTROL_RECORD_COUNT.ToString, CONTROL_RECORD_ROW_NO)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 制御レコードチェック
    ''' </summary>
    ''' <param name="controlRecord"></param>
    ''' <param name="soshinFilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function CheckControlRecordKomoku(ByVal controlRecord As String(), ByVal soshinFilePath As String, ByVal jigyoshoBango As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        ' The six control checks run in this order: blanks, year-month format, data type (which
        ' also stores it for later), business number, processing year-month consistency, and
        ' test/production consistency.
        If Not CheckBlankControlRecord(controlRecord, soshinFilePath, resultClass) Then
            Return False
        End If

        If Not CheckFormControlRecord(controlRecord, soshinFilePath, resultClass) Then
            Return False
        End If

        If Not CheckGetDataShubetsu(controlRecord, soshinFilePath, resultClass) Then
            Return False
        End If

        If Not CheckControlRecordJigyoshoNo(controlRecord, soshinFilePath, jigyoshoBango, resultClass) Then
            Return False
        End If


        If Not CheckControlRecordShoriTaishoNengetsu(controlRecord, soshinFilePath, resultClass) Then
            Return False
        End If

        If Not CheckControlRecordFileKanriBango(controlRecord, soshinFilePath, resultClass) Then
            Return False
        End If

        Return True
    End Function

    Private Shared Function CheckBlankControlRecord(ByVal controlRecord As String(), ByVal soshinFilePath As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        Dim idx As Integer = RECORD_SHUBETSU_COLUMN_NO - 1

        '○レコード種別	’で１列目の「レコード種別」が空白であること
        Dim messageId As MessageID = MessageID.S1DSM4005E
        ' The same message S1DSM4005E is used for every blank field, and only the reported column
        ' differs. Columns 1, 5, 8 and 11 are checked in that order; column 12 is not
        ' blank-checked here.
        Dim rowNo As Integer = CONTROL_RECORD_ROW_NO
        Dim columnNo As Integer = RECORD_SHUBETSU_COLUMN_NO
        idx = RECORD_SHUBETSU_COLUMN_NO - 1
        If String.IsNullOrWhiteSpace(controlRecord(idx)) Then
            SetResult(resultClass, messageId, soshinFilePath, Nothing, rowNo, columnNo)
            Return False
        End If

        ' ○データ種別	’で５列目の「データ種別」が空白であること
        columnNo = DATA_SHUBETSU_COLUMN_NO
        idx = columnNo - 1
        If String.IsNullOrWhiteSpace(controlRecord(idx)) Then
            SetResult(resultClass, messageId, soshinFilePath, Nothing, rowNo, columnNo)
            Return False
        End If

        ' ○事業所番号（医療機関コード）'で８列目の「事業所番号」が空白であること
        columnNo = JIGYOSHI_BANGO_COLUMN_NO
        idx = columnNo - 1
        If String.IsNullOrWhiteSpace(controlRecord(idx)) Then
            SetResult(resultClass, messageId, soshinFilePath, Nothing, rowNo, columnNo)
            Return False
        End If

        '○処理対象年月	’で１１列目の「処理対象年月」が空白であること
        columnNo = SHORI_TAISHO_NENGETSU_COLUMN_NO
        idx = columnNo - 1
        If String.IsNullOrWhiteSpace(controlRecord(idx)) Then
            SetResult(resultClass, messageId, soshinFilePath, Nothing, rowNo, columnNo)
            Return False
        End If

        Return True

    End Function

    Private Shared Function CheckFormControlRecord(ByVal controlRecord As String(), ByVal soshinFilePath As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        ' ○処理年月	’で１１列目の「処理対象年月」の形式が”YYYYMM”ではない
        Dim columnNo As Integer = SHORI_TAISHO_NENGETSU_COLUMN_NO
        ' This runs after the blank check, so column 11 is known to be non-blank here.
        Dim idx As Integer = columnNo - 1
        Dim shoriTaishoNengetsu As String = controlRecord(idx)
        Dim dateAndTime As DateTime
        ' The yyyyMM pattern needs four year digits followed by a month from 01 to 12, so a month
        ' of 13, five digits or surrounding spaces all fail.
        If Not DateTime.TryParseExact(shoriTaishoNengetsu, "yyyyMM", Nothing, DateTimeStyles.None, dateAndTime) Then
            ' ユーザーに入力された値が’YYYYMM’の形式ではない。
            SetResult(resultClass, MessageID.S1DSM4006E, soshinFilePath, "YYYYMM", CONTROL_RECORD_ROW_NO, SHORI_TAISHO_NENGETSU_COLUMN_NO)
            Return False
        End If

        Return True
    End Function

    '制御レコードの「データ種別」を取得
    Private Shared Function CheckGetDataShubetsu(ByVal controlRecord As String(), ByVal soshinFilePath As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        ' This stores the data type in shared state. CheckDataRecordKokanJohoShikibetsuNo and
        ' SetDataShubetsuDictionary read it later for the same file, so this check must run before
        ' the data-record checks.
        fieldFileDataShubetsu = controlRecord(DATA_SHUBETSU_COLUMN_NO - 1)

        ' ４．制御レコード項目の「データ種別」が請求情報定義上、交換情報識別番号に対応する通りであること
        Dim condResult = From ds In seikyuInfoDefinitionDataSet.KokanJohoShikibetsuBangoDef Where ds.DataShubetsu = fieldFileDataShubetsu Select ds.DataShubetsu

        ' The data type only has to appear in at least one KokanJohoShikibetsuBangoDef row; which
        ' identification numbers belong to it is checked per data row later.
        If condResult.ToArray.Length = 0 Then
            SetResult(resultClass, MessageID.S1DSM4010E, soshinFilePath, Nothing, CONTROL_RECORD_ROW_NO, DATA_SHUBETSU_COLUMN_NO)
            Return False
        End If

        Return True

    End Function

    ' ○事業所番号（医療機関コード）	<jigyoshoBango>と異なる
    Private Shared Function CheckControlRecordJigyoshoNo(ByVal controlRecord As String(), ByVal soshinFilePath As String, ByVal jigyoshoBango As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        Dim columnNo As Integer = JIGYOSHI_BANGO_COLUMN_NO
        Dim idx As Integer = columnNo - 1
        ' Column 8 must equal the jigyoshoNo given to the public entry point. String.Equals
        ' compares ordinally and is case-sensitive.
        If Not String.Equals(controlRecord(idx), jigyoshoBango) Then
            SetResult(resultClass, MessageID.S1DSM4007E, soshinFilePath, Nothing, CONTROL_RECORD_ROW_NO, JIGYOSHI_BANGO_COLUMN_NO)
            Return False
        End If

        Return True
    End Function

    Private Shared Function CheckControlRecordShoriTaishoNengetsu(ByVal controlRecord As String(), ByVal soshinFilePath As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        Dim idx As Integer = SHORI_TAISHO_NENGETSU_COLUMN_NO - 1
        Dim shoriTaishoNengetsu As String = controlRecord(idx)
        ' The first file processed in the run fixes the value. A later file with different text in
        ' column 11 fails with S1DSM4008E at row 1, column 11.
        If fieldShoriTaishoNengetsu Is Nothing Then
            fieldShoriTaishoNengetsu = shoriTaishoNengetsu
        Else
            ' ○処理対象年月	全ての送信ファイルで値が同一であること
            If Not String.Equals(shoriTaishoNengetsu, fieldShoriTaishoNengetsu) Then
                SetResult(resultClass, MessageID.S1DSM4008E, soshinFilePath, Nothing, CONTROL_RECORD_ROW_NO, SHORI_TAISHO_NENGETSU_COLUMN_NO)
                Return False
            End If
        End If

        Return True
    End Function

    Private Shared Function CheckControlRecordFileKanriBango(ByVal controlRecord As String(), ByVal soshinFilePath As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        ' Column 12 is read without a blank check; an empty value counts as production because it
        ' differs from TEST_SEIKYU.
        Dim idx As Integer = FILE_KANRI_NO_COLUMN_NO - 1
        Dim fileKanriNo As String = controlRecord(idx)
        ' If file 1 carries TEST_SEIKYU, the flag becomes 1, and a file 2 with any other value
        ' then fails with S1DSM4009E. If file 1 carries anything else, the flag becomes 0, and a
        ' later TEST_SEIKYU file fails the same way.
        If String.Equals(fileKanriNoTestFlag, SEIKYU_KUBUN_SHOKI) Then
            ' 初期状態：No-Testの場合のみTest判定を受け付ける
            If String.Equals(fileKanriNo, TEST_SEIKYU) Then
                fileKanriNoTestFlag = SEIKYU_KUBUN_TEST
            Else
                fileKanriNoTestFlag = SEIKYU_KUBUN_HONBAN
            End If
        Else
            ' Test判定中は、Test一致かどうかのチェック
            If String.Equals(fileKanriNoTestFlag, SEIKYU_KUBUN_TEST) Then
                If Not String.Equals(fileKanriNo, TEST_SEIKYU) Then
                    SetResult(resultClass, MessageID.S1DSM4009E, soshinFilePath, Nothing, CONTROL_RECORD_ROW_NO, FILE_KANRI_NO_COLUMN_NO)
                    Return False
                End If
            ElseIf String.Equals(fileKanriNoTestFlag, SEIKYU_KUBUN_HONBAN) Then
                If String.Equals(fileKanriNo, TEST_SEIKYU) Then
                    SetResult(resultClass, MessageID.S1DSM4009E, soshinFilePath, Nothing, CONTROL_RECORD_ROW_NO, FILE_KANRI_NO_COLUMN_NO)
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    Private Shared Function CheckDataRecordForm(ByVal csvList As List(Of String()), ByVal soshinFilePath As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        Dim rowNo As Integer = 0
        Dim kokanJohoShikibetsuBango As String = Nothing

        ' Loops over data rows only, since index 0 is the control record and the last index is the
        ' end record. For example, 5 rows give indexes 1 to 3, reported as rows 2 to 4.
        For i As Integer = 1 To csvList.Count - 2
            ' The first check writes kokanJohoShikibetsuBango only on success, and any failure
            ' returns at once, so the second check always sees the current row's number.
            rowNo = i + 1

            ' ”	あるレコード種別	’でデータが存在する場合、同一レコード種別で複数のレコードが存在する可能性がある。
            ' たとえば、”１０５	歯科訪問診療提供年月のようなケース
            ' よって１レコードの桁数を超えて存在する項目については、担保できない構造である。
            ' １レコードごとに桁数チェックを実施する
            'データレコードの項目数が設定された交換情報識別番号の定義の項目数と一致すること
            If Not CheckDataRecordKokanJohoShikibetsuNo(csvList(i), rowNo, soshinFilePath, kokanJohoShikibetsuBango, resultClass) Then
                Return False
            End If

            ' ４．データレコードのレコード種別が請求情報定義上、記録種別コードに対応する通りであること
            ' -->項目確認
            ' ５．データレコードの項目数が設定されたレコード種別コードの定義の項目数と一致すること

            ' 請求情報定義上の「レコード種別コード」＝”0”とは、項目数の定義がないことを意味する
            ' この場合、定義もないため項目数のチェックは行われない。
            ' また、データレコードのレコード種別は”"とする。
            If Not checkDataRecordKomokusu(csvList(i), rowNo, soshinFilePath, kokanJohoShikibetsuBango, resultClass) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Sets the ByRef kokanJohoShikibetsuBango only after all three checks pass: at least three
    ''' columns, a non-blank column 3, and a definition row pairing that number with the current
    ''' file's data type.
    ''' </summary>
    Private Shared Function CheckDataRecordKokanJohoShikibetsuNo(ByVal dataRecordRow As String(), ByVal rowNo As Integer, ByVal soshinFilePath As String, ByRef kokanJohoShikibetsuBango As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        Dim kokanJohoShikibetsuBangoTemp As String = Nothing

        ' 交換情報識別番号を３列目から取得する。
        ' データレコードの項目数は交換情報識別番号の定義項目数を満たす必要がある。
        ' 請求情報定義上の「交換情報識別番号」に定義された項目数と同じ列数が存在するかチェック
        If dataRecordRow.Count < KOKAN_JOHO_SHIKIBETSU_NO_COLUMN_NO Then
            ' A short row reports S1DSM4003E, with 3 as the placeholder and as the column.
            SetResult(resultClass, MessageID.S1DSM4003E, soshinFilePath, KOKAN_JOHO_SHIKIBETSU_NO_COLUMN_NO.ToString(), rowNo, KOKAN_JOHO_SHIKIBETSU_NO_COLUMN_NO)
            Return False
        End If

        'データレコードの3列目=交換情報識別番号が存在するかチェック
        kokanJohoShikibetsuBangoTemp = dataRecordRow(KOKAN_JOHO_SHIKIBETSU_NO_COLUMN_NO - 1)
        If String.IsNullOrWhiteSpace(kokanJohoShikibetsuBangoTemp) Then
            SetResult(resultClass, MessageID.S1DSM4005E, soshinFilePath, Nothing, rowNo, KOKAN_JOHO_SHIKIBETSU_NO_COLUMN_NO)
            Return False
        End If

        '請求情報定義上の「交換情報識別番号」に項目があるかどうかをチェックし、項目がない場合はエラー
        ' ４．データレコードのレコード種別が請求情報定義上、記録種別コードに対応する通りであること
        Dim condResult = From ds In seikyuInfoDefinitionDataSet.KokanJohoShikibetsuBangoDef _
                            Where ds.KokanJohoShikibetsuBango = kokanJohoShikibetsuBangoTemp And ds.DataShubetsu = fieldFileDataShubetsu

        ' The match requires both the identification number and fieldFileDataShubetsu, so a number
        ' defined only for another data type is rejected with S1DSM4011E.
        If condResult.Count = 0 Then
            SetResult(resultClass, MessageID.S1DSM4011E, soshinFilePath, Nothing, rowNo, KOKAN_JOHO_SHIKIBETSU_NO_COLUMN_NO)
            Return False
        End If

        kokanJohoShikibetsuBango = kokanJohoShikibetsuBangoTemp
        Return True

    End Function

    'データレコードのレコード種別が請求情報定義上、記録種別コードに対応する通りであることのチェック
    Private Shared Function checkDataRecordKomokusu(ByVal dataRecordRow As String(), ByVal rowNo As Integer, ByVal soshinFilePath As String, ByVal kokanJohoShikibetsuBango As String, ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        ' データレコードのレコード種別が請求情報定義上、記録種別コードに対応する通りであることを確認
        ' ４．データレコードのレコード種別が請求情報定義上、記録種別コードに対応する通りであること

        ' 請求情報定義上の「レコード種別コード」”0”の場合、レコード種別には”"が入ることを前提とする
        ' -->”0”レコード種別は固有の交換情報識別番号を持つことで対応
        Dim dataRecordShubetsuCode As String = Nothing

        ' Takes the RecordShubetsuCode of the first definition row for this number. When that code
        ' is 0, the row has no record-kind column, and code 0 is used for the lookups below.
        Dim recordShubetsuResult = From ds In seikyuInfoDefinitionDataSet.DataRecordDef Where ds.KokanJohoShikibetsuBango = kokanJohoShikibetsuBango Select ds.RecordShubetsuCode

        ' 請求情報定義上の「レコード種別コード」＝”0”とは、項目数の定義がないことを意味する
        ' この場合、データレコードのレコード種別のチェックは行われない。
        If Not recordShubetsuResult.ElementAtOrDefault(0) = RECORD_SHUBETSU_ZERO Then
            ' Otherwise column 4 must exist, be non-blank and match a definition row for the same
            ' number, checked in that order.
            If dataRecordRow.Count < RECORD_SHUBETSU_CODE_COLUMN_NO Then
                SetResult(resultClass, MessageID.S1DSM4003E, soshinFilePath, RECORD_SHUBETSU_CODE_COLUMN_NO.ToString, rowNo, RECORD_SHUBETSU_CODE_COLUMN_NO)
                Return False
            End If

            'データレコードの4列目=レコード種別が存在するかチェック
            dataRecordShubetsuCode = dataRecordRow(RECORD_SHUBETSU_CODE_COLUMN_NO - 1)
            If String.IsNullOrWhiteSpace(dataRecordShubetsuCode) Then
                SetResult(resultClass, MessageID.S1DSM4005E, soshinFilePath, Nothing, rowNo, RECORD_SHUBETSU_CODE_COLUMN_NO)
                Return False
            End If

            'データレコードの4列目=レコード種別が請求情報定義上存在することのチェック
            Dim condResult = From ds In seikyuInfoDefinitionDataSet.DataRecordDef Where ds.KokanJohoShikibetsuBango = kokanJohoShikibetsuBango And ds.RecordShubetsuCode = dataRecordShubetsuCode
            If condResult.Count = 0 Then
                SetResult(resultClass, MessageID.S1DSM4012E, soshinFilePath, Nothing, rowNo, RECORD_SHUBETSU_CODE_COLUMN_NO)
                Return False
            End If
        Else
            dataRecordShubetsuCode = RECORD_SHUBETSU_ZERO
        End If

        '  ・データレコードの項目数が設定されたレコード種別コードの定義の項目数と一致すること
        Dim komokusuResult = From ds In seikyuInfoDefinitionDataSet.DataRecordDef Where ds.KokanJohoShikibetsuBango = kokanJohoShikibetsuBango And ds.RecordShubetsuCode = dataRecordShubetsuCode Select komokusuValue = ds.Komokusu
        ' The expected column count is the definition's Komokusu plus 2, so Komokusu 10 means the
        ' row must have exactly 12 columns. A mismatch reports 12 as the placeholder and gives no
        ' column.
        Dim komokusu As Integer = CInt(komokusuResult.ElementAtOrDefault(0)) + 2
        If Not dataRecordRow.Count.ToString = komokusu.ToString Then
            SetResult(resultClass, MessageID.S1DSM4004E, soshinFilePath, komokusu.ToString, rowNo)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Runs only after CheckDataRecordForm has passed for the file, so it reads the same data rows
    ''' against definitions already confirmed to exist.
    ''' </summary>
    Private Shared Function CheckDataRecordKomoku(ByVal csvList As List(Of String()), ByVal soshinFilePath As String, ByVal serviceTeikyoNengetsuList As List(Of String), ByVal resultClass As SeikyuuJouhouCheckResult) As Boolean
        Dim rowNo As Integer = 0
        For i As Integer = 1 To csvList.Count - 2
            rowNo = i + 1

            ' CheckDataRecordForm has already required these two columns, and a column count
            ' matching the definition, for every data row.
            Dim kokanJohoShikibetsuBango As String = csvList(i)(KOKAN_JOHO_SHIKIBETSU_NO_COLUMN_NO - 1)
            Dim dataRecordShubetsuCode As String = Nothing

            ' 請求情報定義上の「レコード種別コード」”0”の場合、レコード種別には”0"を用いる
            ' -->”0”レコード種別は固有の交換情報識別番号を持つことで対応
            Dim condResult = From ds In seikyuInfoDefinitionDataSet.DataRecordDef Where ds.KokanJohoShikibetsuBango = kokanJohoShikibetsuBango Select ds.RecordShubetsuCode
            ' This follows the same rule as checkDataRecordKomokusu, so both checks look up the
            ' same definition rows.
            If condResult.ElementAtOrDefault(0) = RECORD_SHUBETSU_ZERO Then
                dataRecordShubetsuCode = RECORD_SHUBETSU_ZERO
            Else
                ' When the code is not 0, column 4 is read directly, since CheckDataRecordForm has
                ' confirmed that it exists.
                dataRecordShubetsuCode = csvList(i)(RECORD_SHUBETSU_CODE_COLUMN_NO - 1)
            End If

            '請求情報定義ファイル情報にて、必須性、桁数チェックを行う
            Dim row = From ds In seikyuInfoDefinitionDataSet.KomokuDef _
                            Where ds.RecordShubetsuCode = dataRecordShubetsuCode And ds.KokanJohoShikibetsuBango = kokanJohoShikibetsuBango

            ' A nonzero count converts to True, so items are checked only when KomokuDef has
            ' entries for this number and record kind; otherwise the row passes without item
            ' checks.
            If row.Count Then
                For Each data As SeikyuInfoDefinitionDataSet.KomokuDefRow In row
                    Dim hissu As String = data.Hissu
                    Dim keishiki As String = data.Keishiki

                    ' 請求情報定義上の「項目順序」に対応する項目が通りであること
                    Dim checkColumn As Integer = CInt(data.Bango) + 2
                    ' The item's Bango is offset by 2 to give a 1-based column, so Bango 3 is
                    ' column 5, read at index 4.
                    Dim targetKomoku As String = csvList(i)(checkColumn - 1)

                    ' A blank value is an error only when Hissu is exactly True, and a blank
                    ' optional item also skips the format check.
                    If String.IsNullOrWhiteSpace(targetKomoku) Then
                        ' 必須 "True"(文字列)の場合の必須チェック（エラー）
                        If String.Equals(hissu, REQUIRED_STRING) Then
                            SetResult(resultClass, MessageID.S1DSM4005E, soshinFilePath, Nothing, rowNo, checkColumn)
                            Return False
                        End If
                    Else
                        ' 形式が設定されている時の値が妥当であるかの確認(YYYYMMとなること)
                        If Not String.IsNullOrWhiteSpace(keishiki) Then
                            ' Any non-blank Keishiki triggers the yyyyMM check; the Keishiki text
                            ' itself serves only as the message placeholder.
                            Dim dateTemp As DateTime
                            If Not DateTime.TryParseExact(targetKomoku, "yyyyMM", Nothing, DateTimeStyles.None, dateTemp) Then
                                ' ユーザーに入力された値が'YYYYMM’の形式ではない。（形式エラー）
                                SetResult(resultClass, MessageID.S1DSM4006E, soshinFilePath, keishiki, rowNo, checkColumn)
                                Return False
                            End If

                            ' 項目の内容が「サービス提供年月」である場合、新規送信ファイル個々に対して、重複データが存在する場合、1項目を採用
                            ' 重複するデータがないならば、追加
                            If Not serviceTeikyoNengetsuList.Contains(targetKomoku) Then
                                ' Valid year-months are collected once each across all rows and
                                ' files, in the order first seen, and passed to the send call.
                                serviceTeikyoNengetsuList.Add(targetKomoku)

                            End If
                        End If
                    End If
                Next
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Looks up the document names defined for the current file's data type; only the first match
    ''' is used below.
    ''' </summary>
    Private Shared Sub SetDataShubetsuDictionary(ByVal soshinFilePath As String, ByVal shoruiMeiCountDic As Dictionary(Of String, Integer), ByVal dataShubetsuHaveDic As Dictionary(Of String, List(Of String)))
        ' 請求情報定義上の「データ種別」に対応する通り
        Dim condResult = From ds In seikyuInfoDefinitionDataSet.DataShubetsuShoruiMeishoDef Where ds.DataShubetsu = fieldFileDataShubetsu Select ds.Shoruimei

        ' Counts files per document name, so two files whose data types share a document name give
        ' that name a count of 2.
        If shoruiMeiCountDic.Keys.Contains(condResult(0)) Then
            shoruiMeiCountDic(condResult(0)) += 1
        Else
            shoruiMeiCountDic.Add(condResult(0), 1)
        End If

        '請求上定義上における書類名がデータ部に存在する場合
        '1件のファイルにおける対象の書類名は1件のみ存在することを前提とする
        Dim fileName As String = Path.GetFileName(soshinFilePath)
        ' The key is the file name without its folder, so a second file with the same name in
        ' another folder keeps the first entry. Each entry holds the data type, then the document
        ' name.
        If Not dataShubetsuHaveDic.Keys.Contains(fileName) Then
            Dim haveDataShubetsu As List(Of String) = New List(Of String)
            haveDataShubetsu.Add(fieldFileDataShubetsu)
            haveDataShubetsu.Add(condResult(0))
            dataShubetsuHaveDic.Add(fileName, haveDataShubetsu)
        End If
    End Sub

End Class
End Namespace
