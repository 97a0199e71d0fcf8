' Provides three shared operations for notices: fetching the notice list, updating the confirmed
' state of a list of notice numbers, and downloading one attached file of a notice. Each public
' method follows the same path. It validates into a fresh result object, builds a request
' dictionary where one is needed, and sends through NetworkLogic.CallSendShoriJoho with a
' DelegateMethod callback. It then lets SetResultUtil copy the response into the result. Any
' exception becomes Result.Error with message ID S1DSM0001E, and every exit path ends by calling
' SilentModeManager.DisableSilentMode.
Imports TorneLix.DensoSeikyuAPILibrary.ResultClass
Imports TorneLix.DensoSeikyuAPILibrary.Enum

Namespace LogicClass
    Public Class OshiraseLogic
        ''' <summary>
        ''' テキストファイル添付機能(テンプレートファイル名)
        ''' </summary>
        Friend Shared Property tenpuFileMei As String = Nothing

        ''' <summary>
        ''' お知らせ情報一覧の取得を行う
        ''' </summary>
        ''' <param name="jigyoshoNo">事業所番号</param>
        ''' <param name="todofukenNo">都道府県番号</param>
        ''' <param name="userId">ユーザーID</param>
        Public Shared Function GetOshiraseJohoIchiran(Optional ByVal jigyoshoNo As String = Nothing _
                                                      , Optional ByVal todofukenNo As String = Nothing _
                                                      , Optional ByVal userId As String = Nothing _
                                                      , Optional ByVal userIdDisableFlag As Boolean = False) As OshiraseInfoResult

            ' The result is created before the Try so that the validation early return and the
            ' Catch both hand back this same object. The validators write their failure details
            ' straight into it.
            Dim result As New OshiraseInfoResult
            Try
                'バリデート処理を行う
                If ValidateGetOshiraseJohoIchiran(jigyoshoNo, todofukenNo, userId, result) = False Then
                    ' Returning from inside the Try still runs the Finally, so silent mode is
                    ' disabled after a validation failure too.
                    Return result
                End If

                Dim response As NetworkLogic.Response = Nothing
                Dim delegateMethod As New DelegateMethod
                Dim rd As New RenkeiDataDelegate(AddressOf delegateMethod.SetOshiraseJohoShutokuNichiji)
                ' The list fetch builds no request dictionary, so Nothing is sent as data. The
                ' delegate wraps a method of this fresh DelegateMethod instance and is passed as
                ' the callback.
                response = NetworkLogic.CallSendShoriJoho(ProcessName.OshiraseIchiranShutoku, Nothing, userId, True, userIdDisableFlag, rd, 500000)

                'レスポンスデータのセット処理
                Dim setResultUtil As New SetResultUtil(jigyoshoNo)
                ' jigyoshoNo goes to the SetResultUtil constructor, so the office number is
                ' available while the response is mapped into the result.
                setResultUtil.SetResponseDataToResultClass(ProcessName.OshiraseIchiranShutoku, response, result)

            Catch ex As Exception
                ' Any exception, whether from validation, the network call or the mapping, ends
                ' here with a fixed message ID. Only the message text, taken from
                ' ErrorUtil.CallOutput, differs.
                result.result = [Enum].Result.Error
                result.messageId = MessageID.S1DSM0001E.ToString
                result.message = ErrorUtil.CallOutput(ex)
            Finally
                ' This runs on the validation return, on success and after an exception alike.
                SilentModeManager.DisableSilentMode()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' お知らせ情報一覧の取得を行う際のバリデート処理を行う
        ''' </summary>
        ''' <param name="jigyoshoNo">事業所番号</param>
        ''' <param name="todofukenNo">都道府県番号</param>
        ''' <param name="userId">ユーザーID</param>
        ''' <param name="result">戻り値</param>
        ''' <returns>バリデートの正常判定</returns>
        Private Shared Function ValidateGetOshiraseJohoIchiran(ByVal jigyoshoNo As String _
                                                               , ByVal todofukenNo As String _
                                                               , ByVal userId As String _
                                                               , ByVal result As OshiraseInfoResult) As Boolean

            ' The silent-mode check runs before any argument check, so its failure is the one
            ' reported if several problems exist.
            If SilentModeManager.CheckSilentModeData(result, True, userId) = False Then
                Return False
            End If


            '事業所番号のバリデート処理を行う
            If Validate.ValidateJigyoshoBango(jigyoshoNo, result, False, Nothing, False) = False Then
                Return False
            End If

            ' The prefecture number is validated one of two ways. Without an office number it is
            ' checked normally. With one, the validator is called with True and a reason text.
            ' Either way only one branch runs.
            If jigyoshoNo Is Nothing Then
                '請求書送付先都道府県番号のバリデート処理を行う
                If Validate.ValidateSeikyusakiTodohukenBango(todofukenNo, result, False, Nothing, False) = False Then
                    Return False
                End If
            Else
                '事業所番号がある場合は都道府県番号は未設定
                If Validate.ValidateSeikyusakiTodohukenBango(todofukenNo, result, True, "事業所番号が設定されているため", False) = False Then
                    Return False
                End If
            End If

            'ユーザーIDのバリデート処理を行う
            If Validate.ValidateUserID(userId, result) = False Then
                ' Validators run in a fixed order and stop at the first failure, so the result
                ' carries only the first error found.
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' お知らせ確認状態更新を行う
        ''' </summary>
        ''' <param name="oshiraseNoList">確認状態を更新するお知らせ番号リスト（最大80件）</param>
        ''' <param name="userId">ユーザーID</param>
        Public Shared Function UpdateOshiraseKidokuJoho(ByVal oshiraseNoList As List(Of String), Optional ByVal userID As String = Nothing, Optional ByVal userIdDisableFlag As Boolean = False) As OshiraseKidokuResult

            Dim result As New OshiraseKidokuResult
            Try
                'バリデート処理を行う
                If ValidateUpdateOshiraseKidokuJoho(oshiraseNoList, userID, result) = False Then
                    Return result
                End If

                ' The dictionary is built only after validation succeeds, so the list reaching the
                ' builder has passed ValidateOshiraseBangoList.
                Dim dic As Dictionary(Of String, String) = CreateRenkeiDataUpdateOshiraseKidokuJoho(oshiraseNoList)

                Dim response As NetworkLogic.Response = Nothing
                Dim delegateMethod As New DelegateMethod
                Dim rd As New RenkeiDataDelegate(AddressOf delegateMethod.SetOshiraseJohoKoshinNichiji)
                ' This follows the same send pattern as the list fetch but registers
                ' SetOshiraseJohoKoshinNichiji as the callback.
                response = NetworkLogic.CallSendShoriJoho(ProcessName.OshiraseKidokuJouhouKoushin, dic, userID, True, userIdDisableFlag, rd, 500000)

                'レスポンスデータのセット処理
                Dim setResultUtil As New SetResultUtil(oshiraseNoList)
                ' The notice number list itself is given to SetResultUtil for mapping the update
                ' response.
                setResultUtil.SetResponseDataToResultClass(ProcessName.OshiraseKidokuJouhouKoushin, response, result)

            Catch ex As Exception
                result.result = [Enum].Result.Error
                result.messageId = MessageID.S1DSM0001E.ToString
                result.message = ErrorUtil.CallOutput(ex)
            Finally
                SilentModeManager.DisableSilentMode()
            End Try
            Return result

        End Function

        ''' <summary>
        ''' お知らせ確認状態更新を行う際のバリデート処理を行う
        ''' </summary>
        ''' <param name="oshiraseNoList">お知らせ番号リスト（最大80件）</param>
        ''' <param name="userID">ユーザID</param>
        ''' <param name="result">戻り値</param>
        ''' <returns>バリデートの正常判定</returns>
        Private Shared Function ValidateUpdateOshiraseKidokuJoho(ByVal oshiraseNoList As List(Of String) _
                                                                 , ByVal userID As String _
                                                                 , ByVal result As OshiraseKidokuResult) As Boolean


            ' The checks follow the same order as the list validation: silent mode first, then the
            ' list, then the user ID. The first failure stops the chain.
            If SilentModeManager.CheckSilentModeData(result, True, userID) = False Then
                Return False
            End If


            'お知らせ番号リストのバリデート処理を行う
            If Validate.ValidateOshiraseBangoList(oshiraseNoList, result) = False Then
                Return False
            End If

            'ユーザー情報のバリデート処理を行う
            If Validate.ValidateUserID(userID, result) = False Then
                Return False
            End If

            Return True

        End Function
        ''' <summary>
        ''' 連携データ（お知らせ確認状態更新）を作成する
        ''' </summary>
        ''' <param name="oshiraseNoList">お知らせ番号リスト（最大80件）</param>
        ''' <returns>連携データ</returns>
        Private Shared Function CreateRenkeiDataUpdateOshiraseKidokuJoho(ByVal oshiraseNoList As List(Of String)) As Dictionary(Of String, String)

            Dim oshiraseNoListString As New Text.StringBuilder

            ' This joins the numbers with commas and no spaces. For example, ["A1","B2","C3"]
            ' gives "A1,B2,C3", and an empty list gives an empty string. The length test puts the
            ' separator only before the second and later items.
            For Each oshiraseNo As String In oshiraseNoList
                If oshiraseNoListString.Length = 0 Then
                    oshiraseNoListString.Append(oshiraseNo)
                Else
                    oshiraseNoListString.Append("," & oshiraseNo)
                End If
            Next

            Dim dic As New Dictionary(Of String, String)
            ' The whole joined list travels under one key, kidokuTaishouOshiraseJouhouList.
            NetworkLogic.SettingDictionary(dic, "kidokuTaishouOshiraseJouhouList", oshiraseNoListString.ToString)

            Return dic

        End Function

        ''' <summary>
        ''' お知らせテンプファイル機能（お知らせ添付ファイル）を行う
        ''' </summary>
        ''' <param name="oshiraseNo">お知らせ番号</param>
        ''' <param name="tempFileNo">添付ファイル番号</param>
        ''' <param name="userID">ユーザーID</param>
        Public Shared Function GetOshiraseTempFile(ByVal oshiraseNo As String, ByVal tempFileNo As Integer _
                                                   , Optional ByVal userID As String = Nothing _
                                                   , Optional ByVal userIdDisableFlag As Boolean = False) As OshiraseTempFileResult

            Dim result As New OshiraseTempFileResult
            Try
                'バリデート処理を行う
                If ValidateGetOshiraseTempFile(oshiraseNo, tempFileNo, userID, result) = False Then
                    Return result
                End If

                ' The request carries the notice number and the attachment number under
                ' oshiraseBangou and tenpuFileBangou.
                Dim dic As Dictionary(Of String, String) = CreateRenkeiDataGetOshiraseTempFile(oshiraseNo, tempFileNo)

                Dim response As NetworkLogic.Response = Nothing
                Dim delegateMethod As New DelegateMethod
                Dim rd As New RenkeiDataDelegate(AddressOf delegateMethod.SetOshiraseJohoKoshinNichijiShikibetsuKubun)
                ' The callback here is SetOshiraseJohoKoshinNichijiShikibetsuKubun, which differs
                ' from the other two operations.
                response = NetworkLogic.CallSendShoriJoho(ProcessName.OshiraseTempuFileDownload, dic, userID, True, userIdDisableFlag, rd, 500000)

                Dim setKoushinNichiji As String = Nothing
                ' The builder adds only oshiraseBangou and tenpuFileBangou. So koushinNichiji is
                ' present only if something added it to this same dictionary instance during the
                ' send. When it is absent, an empty string is used rather than Nothing.
                If dic.ContainsKey("koushinNichiji") = True Then
                    setKoushinNichiji = dic("koushinNichiji")
                Else
                    setKoushinNichiji = ""
                End If

                'レスポンスデータのセット処理
                Dim setResultUtil As New SetResultUtil(oshiraseNo, setKoushinNichiji, tempFileNo, tenpuFileMei)
                ' SetResultUtil receives the notice number, the timestamp read above, the
                ' attachment number and the current shared tenpuFileMei value.
                setResultUtil.SetResponseDataToResultClass(ProcessName.OshiraseTempuFileDownload, response, result)

            Catch ex As Exception
                result.result = [Enum].Result.Error
                result.messageId = MessageID.S1DSM0001E.ToString
                result.message = ErrorUtil.CallOutput(ex)
            Finally
                SilentModeManager.DisableSilentMode()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' お知らせテンプファイル機能（お知らせ添付ファイル）を行う際のバリデート処理を行う
        ''' </summary>
        ''' <param name="oshiraseNo">お知らせ番号</param>
        ''' <param name="tempFileNo">添付ファイル番号</param>
        ''' <param name="userID">ユーザID</param>
        ''' <param name="result">戻り値</param>
        ''' <returns>バリデートの正常判定</returns>
        Private Shared Function ValidateGetOshiraseTempFile(ByVal oshiraseNo As String _
                                               , ByVal tempFileNo As Integer _
                                               , ByVal userID As String _
                                               , ByVal result As OshiraseTempFileResult) As Boolean

            If SilentModeManager.CheckSilentModeData(result, True, userID) = False Then
                Return False
            End If

            'お知らせ番号のバリデート処理を行う
            If Validate.ValidateOshiraseBango(oshiraseNo, result, False) = False Then
                Return False
            End If

            'テンプファイル番号のバリデート処理を行う
            If Validate.ValidateTenpuFileBango(tempFileNo, result) = False Then
                Return False
            End If

            'ユーザーIDのバリデート処理を行う
            If Validate.ValidateUserID(userID, result) = False Then
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' 連携データ（お知らせ添付ファイル情報一覧の取得）を作成する
        ''' </summary>
        ''' <param name="oshiraseNo">お知らせ番号</param>
        ''' <param name="tempFileNo">テンプファイル番号</param>
        ''' <returns>連携データ</returns>
        Private Shared Function CreateRenkeiDataGetOshiraseTempFile(ByVal oshiraseNo As String, ByVal tempFileNo As Integer) As Dictionary(Of String, String)

            Dim dic As New Dictionary(Of String, String)
            NetworkLogic.SettingDictionary(dic, "oshiraseBangou", oshiraseNo)
            ' The attachment number is sent as text. For example, 3 becomes "3".
            NetworkLogic.SettingDictionary(dic, "tenpuFileBangou", tempFileNo.ToString)

            Return dic
        End Function

    End Class
End Namespace
