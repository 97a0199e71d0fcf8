' Provides two shared entry points for notification documents. One lists the documents for an
' office and billing prefecture, optionally narrowed by document number and processing month. The
' other fetches document files for a required list of document numbers. Each public method
' validates silent-mode data and then the arguments in order, writing any failure into its result.
' It then builds a string dictionary of request fields, sends it through
' NetworkLogic.CallSendShoriJoho, and maps the response with SetResultUtil. Exceptions become an
' Error result with S1DSM0001E, and Finally disables silent mode on every exit.
Imports System.Text
Imports TorneLix.DensoSeikyuAPILibrary.Common
Imports TorneLix.DensoSeikyuAPILibrary.ResultClass
Imports TorneLix.DensoSeikyuAPILibrary.Enum

Namespace LogicClass
''' <summary>
''' Holds no state; every member is Shared.
''' </summary>
Public Class TsuchiBunshoLogic

    ''' <summary>
    ''' 通知文書一覧取得
    ''' </summary>
    ''' <param name="jigyoshoNo">（必須）事業所番号</param>
    ''' <param name="todofukenNo">（必須）請求先都道府県番号</param>
    ''' <param name="tsuchiBunshoNo">（任意）通知文書番号</param>
    ''' <param name="shoriTaishoNengetsu">（任意）処理対象年月</param>
    ''' <param name="userId">（任意）利用者ID</param>
    ''' <param name="userIdDisableFlag">（任意）利用者IDチェック無効フラグ</param>
    Public Shared Function GetTsuchiBunshoIchiran(ByVal jigyoshoNo As String,
                                                  ByVal todofukenNo As String,
                                                  Optional ByVal tsuchiBunshoNo As String = Nothing,
                                                  Optional ByVal shoriTaishoNengetsu As String = Nothing,
                                                  Optional ByVal userId As String = Nothing,
                                                  Optional ByVal userIdDisableFlag As Boolean = False) As TsuchiBunshoListResult

        ' Created before the Try so the Catch block and the final Return fill and hand back this
        ' same instance.
        Dim result As New TsuchiBunshoListResult

        Try
            ' The validator has already recorded the failure in result; the Finally block still
            ' runs on this early Return and disables silent mode.
            If Not ValidateGetTsuchiBunshoIchiran(jigyoshoNo, todofukenNo, tsuchiBunshoNo, shoriTaishoNengetsu, userId, result) Then
                Return result
            End If

            Dim renkeiData As Dictionary(Of String, String) =
                CreateRenkeiDataGetTsuchiBunshoIchiran(jigyoshoNo, todofukenNo, tsuchiBunshoNo, shoriTaishoNengetsu)

            Dim response As NetworkLogic.Response = Nothing

            ' The trailing True, Nothing and 500000 match every other call site of
            ' CallSendShoriJoho in these classes; userIdDisableFlag is only forwarded, and
            ' ValidateUserID runs regardless of it.
            response = NetworkLogic.CallSendShoriJoho(ProcessName.TsuuchibunshoIchiranShutoku, renkeiData, userId, True, userIdDisableFlag, Nothing, 500000)

            Dim setResultUtil As New SetResultUtil
            setResultUtil.SetResponseDataToResultClass(ProcessName.TsuuchibunshoIchiranShutoku, response, result)

        Catch ex As Exception
            ' Any exception from validation, request building, the call or the mapping ends here
            ' and is reported as Error with S1DSM0001E.
            result.result = TorneLix.DensoSeikyuAPILibrary.Enum.Result.Error
            result.messageId = MessageID.S1DSM0001E.ToString
            result.message = ErrorUtil.CallOutput(ex)
        Finally
            ' Runs on success, validation failure and exception alike.
            SilentModeManager.DisableSilentMode()
        End Try

        Return result

    End Function

    ''' <summary>
    ''' 通知文書一覧取得の入力チェック
    ''' </summary>
    ''' <param name="jigyoshoNo">事業所番号</param>
    ''' <param name="todofukenNo">請求先都道府県番号</param>
    ''' <param name="tsuchiBunshoNo">通知文書番号</param>
    ''' <param name="shoriTaishoNengetsu">処理対象年月</param>
    ''' <param name="userId">利用者ID</param>
    ''' <param name="result">チェックエラーの場合、チェック結果に情報を設定して返す</param>
    ''' <returns>true:チェックOK、false:チェックエラー</returns>
    Private Shared Function ValidateGetTsuchiBunshoIchiran(ByVal jigyoshoNo As String, ByVal todofukenNo As String,
                                                           ByVal tsuchiBunshoNo As String, ByVal shoriTaishoNengetsu As String,
                                                           ByVal userId As String, ByVal result As TsuchiBunshoListResult) As Boolean

        ' Silent-mode data is checked first; each later check runs only if every earlier one
        ' passed.
        If Not SilentModeManager.CheckSilentModeData(result, True, userId) Then
            Return False
        End If

        If Not Validate.ValidateJigyoshoBango(jigyoshoNo, result, True, Nothing, False) Then
            Return False
        End If

        If Not Validate.ValidateSeikyusakiTodohukenBango(todofukenNo, result, True, Nothing, False) Then
            Return False
        End If

        ' The optional document number is validated even when omitted, with both flags False.
        If Not Validate.ValidateTsuchiBunshoBango(tsuchiBunshoNo, result, False, False) Then
            Return False
        End If

        If Not Validate.ValidateShoriTaishoNengetsu(shoriTaishoNengetsu, result) Then
            Return False
        End If

        If Not Validate.ValidateUserID(userId, result) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 通知文書情報API_通知文書一覧取得で使用する連携データをディクショナリ形式で作成する
    ''' </summary>
    ''' <param name="jigyoshoNo">事業所番号</param>
    ''' <param name="todofukenNo">都道府県番号</param>
    ''' <param name="tsuchiBunshoNo">通知文書番号</param>
    ''' <param name="shoriTaishoNengetsu">処理対象年月</param>
    ''' <returns>連携データ</returns>
    Private Shared Function CreateRenkeiDataGetTsuchiBunshoIchiran(ByVal jigyoshoNo As String, ByVal todofukenNo As String,
                                                                   ByVal tsuchiBunshoNo As String, ByVal shoriTaishoNengetsu As String) _
                                                                As Dictionary(Of String, String)

        Dim dic As New Dictionary(Of String, String)

        NetworkLogic.SettingDictionary(dic, "jigyoushoBangou", jigyoshoNo)
        NetworkLogic.SettingDictionary(dic, "todouhukenCode", todofukenNo)
        ' Carries a single document number under tsuuchiBunshoBangou, while the file request sends
        ' a joined list under tsuuchiBunshoBangouList.
        NetworkLogic.SettingDictionary(dic, "tsuuchiBunshoBangou", tsuchiBunshoNo)
        NetworkLogic.SettingDictionary(dic, "seikyuuNengetsu", shoriTaishoNengetsu)

        Return dic
    End Function

    ''' <summary>
    ''' 通知文書ファイル取得
    ''' </summary>
    ''' <param name="jigyoshoNo">（必須）事業所番号</param>
    ''' <param name="todofukenNo">（必須）請求先都道府県番号</param>
    ''' <param name="tsuchiBunshoNoList">（必須）通知文書番号リスト</param>
    ''' <param name="userId">（任意）利用者ID</param>
    ''' <param name="userIdDisableFlag">（任意）利用者IDチェック無効フラグ</param>
    Public Shared Function GetTsuchiBunshoFile(ByVal jigyoshoNo As String,
                                               ByVal todofukenNo As String,
                                               ByVal tsuchiBunshoNoList As List(Of String),
                                               Optional ByVal userId As String = Nothing,
                                               Optional ByVal userIdDisableFlag As Boolean = False) As TsuchiBunshoFileResult

        ' Created before the Try so both the Catch block and the final Return work on this one
        ' instance.
        Dim result As New TsuchiBunshoFileResult

        Try
            ' Unlike GetShomeiStatus, this method does not turn an empty list into Nothing, so the
            ' list reaches ValidateTsuchiBunshoBangoList exactly as passed.
            If Not ValidateGetTsuchiBunshoFile(jigyoshoNo, todofukenNo, tsuchiBunshoNoList, userId, result) Then
                Return result
            End If

            Dim renkeiData As Dictionary(Of String, String) =
                CreateRenkeiDataGetTsuchiBunshoFile(jigyoshoNo, todofukenNo, tsuchiBunshoNoList)

            Dim response As NetworkLogic.Response = Nothing

            response = NetworkLogic.CallSendShoriJoho(ProcessName.TsuuchibunshoFileDownload, renkeiData, userId, True, userIdDisableFlag, Nothing, 500000)

            Dim setResultUtil As New SetResultUtil
            setResultUtil.SetResponseDataToResultClass(ProcessName.TsuuchibunshoFileDownload, response, result)

        Catch ex As Exception
            result.result = TorneLix.DensoSeikyuAPILibrary.Enum.Result.Error
            result.messageId = MessageID.S1DSM0001E.ToString
            result.message = ErrorUtil.CallOutput(ex)
        Finally
            SilentModeManager.DisableSilentMode()
        End Try

        Return result

    End Function

    ''' <summary>
    ''' 通知文書ファイル取得の入力チェック
    ''' </summary>
    ''' <param name="jigyoshoNo">事業所番号</param>
    ''' <param name="todofukenNo">都道府県番号</param>
    ''' <param name="tsuchiBunshoNoList">通知文書番号リスト</param>
    ''' <param name="userId">利用者ID</param>
    ''' <param name="result">チェック結果クラス(送信結果格納用)</param>
    ''' <returns>true:チェックOK、false:チェックエラー</returns>
    Private Shared Function ValidateGetTsuchiBunshoFile(ByVal jigyoshoNo As String, ByVal todofukenNo As String,
                                                        ByVal tsuchiBunshoNoList As List(Of String), ByVal userId As String,
                                                        ByVal result As TsuchiBunshoFileResult) As Boolean

        If Not SilentModeManager.CheckSilentModeData(result, True, userId) Then
            Return False
        End If

        If Not Validate.ValidateJigyoshoBango(jigyoshoNo, result, True, Nothing, False) Then
            Return False
        End If

        If Not Validate.ValidateSeikyusakiTodohukenBango(todofukenNo, result, True, Nothing, False) Then
            Return False
        End If

        ' The whole list goes to one dedicated validator rather than through a per-item loop as in
        ' ShomeiLogic.
        If Not Validate.ValidateTsuchiBunshoBangoList(tsuchiBunshoNoList, result) Then
            Return False
        End If

        If Not Validate.ValidateUserID(userId, result) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 通知文書情報API_通知文書ファイル取得で使用する連携データをディクショナリ形式で作成する
    ''' </summary>
    ''' <param name="jigyoshoNo">事業所番号</param>
    ''' <param name="todofukenNo">都道府県番号</param>
    ''' <param name="tsuchiBunshoNoList">通知文書番号リスト</param>
    ''' <returns>連携データ</returns>
    Private Shared Function CreateRenkeiDataGetTsuchiBunshoFile(ByVal jigyoshoNo As String, ByVal todofukenNo As String,
                                                                ByVal tsuchiBunshoNoList As List(Of String)) _
                                                            As Dictionary(Of String, String)

        ' Iterates without a Nothing check, so it relies on validation having accepted the list.
        ' If it were Nothing, the resulting exception would surface through the caller's Catch as
        ' S1DSM0001E.
        Dim result As New StringBuilder
        For Each tsuchibunshoNo As String In tsuchiBunshoNoList
            ' The comma depends on the builder's length: {"1","2"} gives "1,2", and a leading
            ' empty entry is absorbed, so {"","2"} gives "2".
            If result.Length = 0 Then
                result.Append(tsuchibunshoNo)
            Else
                result.Append("," + tsuchibunshoNo)
            End If
        Next

        Dim dic As New Dictionary(Of String, String)

        NetworkLogic.SettingDictionary(dic, "jigyoushoBangou", jigyoshoNo)
        NetworkLogic.SettingDictionary(dic, "todouhukenCode", todofukenNo)
        ' If an empty list reached this point, it would send an empty string here rather than the
        ' Nothing that ShomeiLogic sends for its empty list.
        NetworkLogic.SettingDictionary(dic, "tsuuchiBunshoBangouList", result.ToString)

        Return dic
    End Function
End Class
End Namespace
