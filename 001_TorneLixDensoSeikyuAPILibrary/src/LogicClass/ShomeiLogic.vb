' Provides four shared entry points for signature sending: cancelling a registration, fetching the
' sending status, fetching the sending result, and fetching the cancellation result. Every public
' method runs the same pipeline. A private validator checks silent-mode data and then each
' argument, writing any failure into the result object. A private builder turns the arguments into
' a string dictionary of request fields, NetworkLogic.CallSendShoriJoho sends it under a
' ProcessName, and SetResultUtil maps the response back onto the result. An exception at any stage
' becomes an Error result, and silent mode is disabled in Finally on every exit path, including
' validation failure.
Imports System.Text
Imports TorneLix.DensoSeikyuAPILibrary.Common
Imports TorneLix.DensoSeikyuAPILibrary.ResultClass
Imports TorneLix.DensoSeikyuAPILibrary.Enum

Namespace LogicClass
''' <summary>
''' Holds no state; every member is Shared, so calls from different callers share nothing here
''' except whatever SilentModeManager and NetworkLogic keep themselves.
''' </summary>
Public Class ShomeiLogic

    ''' <summary>
    ''' 署名送信登録取消（案内用総括番号指定）
    ''' </summary>
    ''' <param name="totatsuNo">（必須）案内用総括番号</param>
    ''' <param name="userID">（任意）利用者ID</param>
    ''' <param name="userIdDisableFlag">（任意）利用者IDチェック無効フラグ</param>
    Public Shared Function CancelShomeiSoshin(ByVal totatsuNo As String,
                                              Optional ByVal userID As String = Nothing,
                                              Optional ByVal userIdDisableFlag As Boolean = False) As ShomeiTorikeshiResult

        ' Created before the Try so the Catch block and the final Return fill and hand back this
        ' same instance; the caller gets a result object on every path.
        Dim result As New ShomeiTorikeshiResult

        Try
            ' The validator has already written its error into result, so it is returned
            ' unchanged; the Finally block still runs on this early Return and disables silent
            ' mode.
            If Not ValidateCancelShomeiSoshin(totatsuNo, userID, result) Then
                Return result
            End If

            Dim renkeiData As Dictionary(Of String, String) = CreateRenkeiDataCancelShomeiSoshin(totatsuNo)

            Dim response As NetworkLogic.Response = Nothing

            ' The trailing True, Nothing and 500000 are passed identically by every public method
            ' in this class. userIdDisableFlag is only forwarded here, and the validator above
            ' runs ValidateUserID whatever its value.
            response = NetworkLogic.CallSendShoriJoho(ProcessName.ShomeiSoushinTorikeshi, renkeiData, userID, True, userIdDisableFlag, Nothing, 500000)

            Dim setResultUtil As New SetResultUtil
            ' The same ProcessName used for the request is passed again, so the mapping applied to
            ' the response matches the operation that was sent.
            setResultUtil.SetResponseDataToResultClass(ProcessName.ShomeiSoushinTorikeshi, response, result)

        Catch ex As Exception
            ' Reached by an exception from validation, request building, the network call or
            ' response mapping; whatever the cause, the caller sees Error status with message id
            ' S1DSM0001E and the text from ErrorUtil.CallOutput.
            result.result = TorneLix.DensoSeikyuAPILibrary.Enum.Result.Error
            result.messageId = MessageID.S1DSM0001E.ToString
            result.message = ErrorUtil.CallOutput(ex)
        Finally
            ' Runs after success, validation failure and exceptions alike, so silent mode is
            ' turned off at the end of every call whatever the outcome.
            SilentModeManager.DisableSilentMode()
        End Try

        Return result

    End Function

    ''' <summary>
    ''' 署名送信登録取消（案内用総括番号指定）の入力チェック
    ''' </summary>
    ''' <param name="totatsuNo">総括番号</param>
    ''' <param name="userID">利用者ID</param>
    ''' <param name="result">チェックエラーの場合、チェック結果に情報を設定して返す</param>
    ''' <returns>true:チェックOK、false:チェックエラー</returns>
    Private Shared Function ValidateCancelShomeiSoshin(ByVal totatsuNo As String, ByVal userID As String,
                                                       ByVal result As ShomeiTorikeshiResult) As Boolean

        ' Silent-mode data is checked before any argument, using userID. Each check returns False
        ' at once, so the checks after the first failure never run and result holds what that
        ' failing check recorded.
        If Not SilentModeManager.CheckSilentModeData(result, True, userID) Then
            Return False
        End If

        ' The first flag is True here, matching the (必須) marking of this argument; the per-item
        ' list check and the optional cancellation-number check further down pass False in this
        ' position.
        If Not Validate.ValidateTotatsuBango(totatsuNo, result, True, False, False) Then
            Return False
        End If

        If Not Validate.ValidateUserID(userID, result) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 振込元総括情報API_署名送信登録取消（案内用総括番号指定）で使用する連携データをディクショナリ形式で作成する
    ''' </summary>
    ''' <param name="totatsuNo">総括番号</param>
    ''' <returns>連携データ</returns>
    Private Shared Function CreateRenkeiDataCancelShomeiSoshin(ByVal totatsuNo As String) _
    As Dictionary(Of String, String)

        Dim dic As New Dictionary(Of String, String)

        ' Uses Dictionary.Add directly, unlike the other builders in this class, which go through
        ' NetworkLogic.SettingDictionary; the toutatsuBangou key is therefore added whatever its
        ' value.
        dic.Add("toutatsuBangou", totatsuNo)

        Return dic
    End Function

    ''' <summary>
    ''' 署名送信状況取得
    ''' </summary>
    ''' <param name="jigyoshoNo">（必須）事業所番号</param>
    ''' <param name="todofukenNo">（必須）請求先都道府県番号</param>
    ''' <param name="totatsuNoList">（任意）総括番号リスト</param>
    ''' <param name="shoriTaishoNengetsu">（任意）処理対象年月</param>
    ''' <param name="userID">（任意）利用者ID</param>
    ''' <param name="userIdDisableFlag">（任意）利用者IDチェック無効フラグ</param>
    Public Shared Function GetShomeiStatus(ByVal jigyoshoNo As String,
                                           ByVal todofukenNo As String,
                                           Optional ByVal totatsuNoList As List(Of String) = Nothing,
                                           Optional ByVal shoriTaishoNengetsu As String = Nothing,
                                           Optional ByVal userID As String = Nothing,
                                           Optional ByVal userIdDisableFlag As Boolean = False) As ShomeiStatusResult

        ' Created before the Try so both the Catch block and the final Return work on this one
        ' instance.
        Dim result As New ShomeiStatusResult

        Try

            ' 総括番号リストが要素数0個の場合、未設定と同じ扱いとする
            If totatsuNoList IsNot Nothing AndAlso totatsuNoList.Count = 0 Then
                ' Because the list is normalised here, both the validator and the builder see
                ' Nothing. An empty list therefore sends toutatsuBangouList as Nothing, not as the
                ' empty string the join loop would otherwise produce.
                totatsuNoList = Nothing
            End If

            If Not ValidateGetShomeiStatus(jigyoshoNo, todofukenNo, totatsuNoList,
                                           shoriTaishoNengetsu, userID, result) Then
                Return result
            End If

            Dim renkeiData As Dictionary(Of String, String) = CreateRenkeiDataGetShomeiStatus(
                totatsuNoList, jigyoshoNo, todofukenNo, shoriTaishoNengetsu)

            Dim response As NetworkLogic.Response = Nothing

            response = NetworkLogic.CallSendShoriJoho(ProcessName.ShomeiSoushinStatusShutoku, renkeiData, userID, True, userIdDisableFlag, Nothing, 500000)

            Dim setResultUtil As New SetResultUtil
            setResultUtil.SetResponseDataToResultClass(ProcessName.ShomeiSoushinStatusShutoku, response, result)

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
    ''' 署名送信状況取得の入力チェック
    ''' </summary>
    ''' <param name="jigyoshoNo">事業所番号</param>
    ''' <param name="todofukenNo">請求先都道府県番号</param>
    ''' <param name="totatsuNoList">総括番号リスト</param>
    ''' <param name="shoriTaishoNengetsu">処理対象年月</param>
    ''' <param name="userID">利用者ID</param>
    ''' <param name="result">チェックエラーの場合、チェック結果に情報を設定して返す</param>
    ''' <returns>true:チェックOK、false:チェックエラー</returns>
    Private Shared Function ValidateGetShomeiStatus(ByVal jigyoshoNo As String,
                                                    ByVal todofukenNo As String,
                                                    ByVal totatsuNoList As List(Of String),
                                                    ByVal shoriTaishoNengetsu As String,
                                                    ByVal userID As String,
                                                    ByVal result As ShomeiStatusResult) As Boolean

        If Not SilentModeManager.CheckSilentModeData(result, True, userID) Then
            Return False
        End If

        ' Office number and billing prefecture use the flag pattern (True, Nothing, False), the
        ' same as in TsuchiBunshoLogic.
        If Not Validate.ValidateJigyoshoBango(jigyoshoNo, result, True, Nothing, False) Then
            Return False
        End If

        If Not Validate.ValidateSeikyusakiTodohukenBango(todofukenNo, result, True, Nothing, False) Then
            Return False
        End If

        ' 総括番号リスト
        If Not totatsuNoList Is Nothing AndAlso totatsuNoList.Count > 0 Then
            ' Each entry is checked with the first flag False and the loop stops at the first
            ' rejected entry: for a three-item list whose second item fails, the third is never
            ' checked.
            For Each totatsuNo As String In totatsuNoList
                If Not Validate.ValidateTotatsuBango(totatsuNo, result, False, False, False) Then
                    Return False
                End If
            Next
        End If

        ' 処理対象年月
        If Not Validate.ValidateShoriTaishoNengetsu(shoriTaishoNengetsu, result) Then
            Return False
        End If

        ' Runs last, so a user-ID error is reported only when every other check has passed.
        If Not Validate.ValidateUserID(userID, result) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 振込元総括情報API_署名送信状況取得で使用する連携データをディクショナリ形式で作成する
    ''' </summary>
    ''' <param name="totatsuNoList">総括番号リスト</param>
    ''' <param name="jigyoshoNo">事業所番号</param>
    ''' <param name="todofukenNo">請求先都道府県番号</param>
    ''' <param name="shoriTaishoNengetsu">処理対象年月</param>
    ''' <returns>連携データ</returns>
    Private Shared Function CreateRenkeiDataGetShomeiStatus(
    ByVal totatsuNoList As List(Of String),
    ByVal jigyoshoNo As String,
    ByVal todofukenNo As String,
    ByVal shoriTaishoNengetsu As String) _
    As Dictionary(Of String, String)

        ' Stays Nothing when no list was given, including an empty list normalised by
        ' GetShomeiStatus, and that Nothing is what reaches SettingDictionary.
        Dim totatsuNoListString As String = Nothing

        If Not totatsuNoList Is Nothing Then
            Dim result As New StringBuilder
            For Each totatsuNo As String In totatsuNoList
                ' The comma depends on the builder's current length, not on the element's
                ' position. {"A","B","C"} gives "A,B,C", but a leading empty entry adds nothing,
                ' so {"","B"} gives "B" with no leading comma.
                If result.Length = 0 Then
                    result.Append(totatsuNo)
                Else
                    result.Append("," + totatsuNo)
                End If
            Next

            totatsuNoListString = result.ToString
        End If

        Dim dic As New Dictionary(Of String, String)

        NetworkLogic.SettingDictionary(dic, "jigyoushoBangou", jigyoshoNo)
        NetworkLogic.SettingDictionary(dic, "todouhukenCode", todofukenNo)
        NetworkLogic.SettingDictionary(dic, "toutatsuBangouList", totatsuNoListString)
        NetworkLogic.SettingDictionary(dic, "seikyuuNengetsu", shoriTaishoNengetsu)

        Return dic
    End Function

    ''' <summary>
    ''' 署名送信結果取得
    ''' </summary>
    ''' <param name="totatsuNo">（必須）総括番号</param>
    ''' <param name="userID">（任意）利用者ID</param>
    ''' <param name="userIdDisableFlag">（任意）利用者IDチェック無効フラグ</param>
    Public Shared Function GetShomeiSoshinTenkenKekka(ByVal totatsuNo As String,
                                                      Optional ByVal userID As String = Nothing,
                                                      Optional ByVal userIdDisableFlag As Boolean = False) _
                                                      As ShomeiTenkenResult

        ' Created before the Try so both the Catch block and the final Return work on this one
        ' instance.
        Dim result As New ShomeiTenkenResult

        Try
            If Not ValidateGetShomeiSoshinTenkenKekka(totatsuNo, userID, result) Then
                Return result
            End If

            Dim renkeiData As Dictionary(Of String, String) = _
                CreateRenkeiDataGetShomeiSoshinTenkenKekka(totatsuNo)

            Dim response As NetworkLogic.Response = Nothing

            ' Same call shape as the other operations; only the ProcessName and the request
            ' dictionary differ.
            response = NetworkLogic.CallSendShoriJoho(ProcessName.ShomeiSoushinTenkenKekkaShutoku, renkeiData, userID, True, userIdDisableFlag, Nothing, 500000)

            Dim setResultUtil As New SetResultUtil
            setResultUtil.SetResponseDataToResultClass(ProcessName.ShomeiSoushinTenkenKekkaShutoku, response, result)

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
    ''' 署名送信結果取得の入力チェック
    ''' </summary>
    ''' <param name="totatsuNo">総括番号</param>
    ''' <param name="userID">利用者ID</param>
    ''' <param name="result">チェックエラーの場合、チェック結果に情報を設定して返す</param>
    ''' <returns>true:チェックOK、false:チェックエラー</returns>
    Private Shared Function ValidateGetShomeiSoshinTenkenKekka(ByVal totatsuNo As String, ByVal userID As String,
                                                               ByVal result As ShomeiTenkenResult) As Boolean

        If Not SilentModeManager.CheckSilentModeData(result, True, userID) Then
            Return False
        End If

        ' Same required-number flags (True, False, False) as the cancel operation, so the two
        ' accept the same summary-number forms.
        If Not Validate.ValidateTotatsuBango(totatsuNo, result, True, False, False) Then
            Return False
        End If

        If Not Validate.ValidateUserID(userID, result) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 振込元総括情報API_署名送信結果取得で使用する連携データをディクショナリ形式で作成する
    ''' </summary>
    ''' <param name="totatsuNo">総括番号</param>
    ''' <returns>連携データ</returns>
    Private Shared Function CreateRenkeiDataGetShomeiSoshinTenkenKekka(ByVal totatsuNo As String) _
    As Dictionary(Of String, String)

        Dim dic As New Dictionary(Of String, String)

        ' Goes through SettingDictionary for the same toutatsuBangou key that the cancel builder
        ' adds with Dictionary.Add.
        NetworkLogic.SettingDictionary(dic, "toutatsuBangou", totatsuNo)

        Return dic
    End Function

    ''' <summary>
    ''' 署名送信取消結果取得
    ''' </summary>
    ''' <param name="totatsuNo">（必須）案内用総括番号</param>
    ''' <param name="torikeshiTotatsuNo">（任意）取消分総括番号</param>
    ''' <param name="userID">（任意）利用者ID</param>
    ''' <param name="userIdDisableFlag">（任意）利用者IDチェック無効フラグ</param>
    Public Shared Function GetShomeiSoshinTorikeshiKekka(ByVal totatsuNo As String,
                                                         Optional ByVal torikeshiTotatsuNo As String = Nothing,
                                                         Optional ByVal userID As String = Nothing,
                                                         Optional ByVal userIdDisableFlag As Boolean = False) _
                                                         As ShomeiTorikeshiKekkaResult

        ' Created before the Try so both the Catch block and the final Return work on this one
        ' instance.
        Dim result As New ShomeiTorikeshiKekkaResult

        Try
            ' Both summary numbers are passed to the validator, so an invalid optional
            ' cancellation number also stops the request before anything is sent.
            If Not ValidateGetShomeiSoshinTorikeshiKekka(totatsuNo, torikeshiTotatsuNo, userID, result) Then
                Return result
            End If

            Dim renkeiData As Dictionary(Of String, String) =
                CreateRenkeiDataGetShomeiSoshinTorikeshiKekka(totatsuNo, torikeshiTotatsuNo)

            Dim response As NetworkLogic.Response = Nothing

            response = NetworkLogic.CallSendShoriJoho(ProcessName.ShomeiSoushinTorikeshiKekkaShutoku, renkeiData, userID, True, userIdDisableFlag, Nothing, 500000)

            Dim setResultUtil As New SetResultUtil
            setResultUtil.SetResponseDataToResultClass(ProcessName.ShomeiSoushinTorikeshiKekkaShutoku, response, result)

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
    ''' 署名送信取消結果取得の入力チェック
    ''' </summary>
    ''' <param name="totatsuNo">総括番号</param>
    ''' <param name="torikeshiTotatsuNo">取消分総括番号</param>
    ''' <param name="userID">利用者ID</param>
    ''' <param name="result">チェックエラーの場合、チェック結果に情報を設定して返す</param>
    ''' <returns>true:チェックOK、false:チェックエラー</returns>
    Private Shared Function ValidateGetShomeiSoshinTorikeshiKekka(ByVal totatsuNo As String, ByVal torikeshiTotatsuNo As String, ByVal userID As String,
                                                                  ByVal result As ShomeiTorikeshiKekkaResult) As Boolean

        If Not SilentModeManager.CheckSilentModeData(result, True, userID) Then
            Return False
        End If

        If Not Validate.ValidateTotatsuBango(totatsuNo, result, True, False, False) Then
            Return False
        End If

        ' The optional cancellation number is validated even when omitted, with flags (False,
        ' False, True); this is the only call in the class that passes True as the third flag.
        If Not Validate.ValidateTotatsuBango(torikeshiTotatsuNo, result, False, False, True) Then
            Return False
        End If

        If Not Validate.ValidateUserID(userID, result) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 振込元総括情報API_署名送信取消結果取得で使用する連携データをディクショナリ形式で作成する
    ''' </summary>
    ''' <param name="totatsuNo">案内用総括番号</param>
    ''' <param name="torikeshiTotatsuNo">取消分総括番号</param>
    ''' <returns>連携データ</returns>
    Private Shared Function CreateRenkeiDataGetShomeiSoshinTorikeshiKekka(ByVal totatsuNo As String, ByVal torikeshiTotatsuNo As String) _
    As Dictionary(Of String, String)

        Dim dic As New Dictionary(Of String, String)

        NetworkLogic.SettingDictionary(dic, "toutatsuBangou", totatsuNo)
        ' torikeshiToutatsuBangou is handed to SettingDictionary even when the optional argument
        ' was omitted and is Nothing.
        NetworkLogic.SettingDictionary(dic, "torikeshiToutatsuBangou", torikeshiTotatsuNo)

        Return dic
    End Function

End Class
End Namespace
