' Keeps process-wide silent mode settings in shared properties. EnableSilentMode stores the
' password, the warning flag and the proxy credentials, and DisableSilentMode clears them and
' deletes the proxy info file. CheckSilentModeData runs before each operation: it clears
' additionalData, checks that the user ID and stored password are not blank when silent mode is on
' and login is required, and then writes the proxy info file if a proxy user is set. Because the
' state is shared, one call to EnableSilentMode affects every later operation until
' DisableSilentMode runs.
Imports System.IO

Public Class SilentModeManager

#Region "プロパティ"

    ''' <summary>
    ''' Read by ValidateSilentMode and CreateProxyInfoFile; while it is False both of them skip
    ''' their work.
    ''' </summary>
    Friend Shared Property silentModeFlag As Boolean = False

    ''' <summary>
    ''' ValidateSilentMode checks this stored password, not one supplied by the caller.
    ''' </summary>
    Friend Shared Property password As String = Nothing
    Friend Shared Property ignoreWarningFlag As Boolean = False

    Friend Shared Property proxyUserId As String = Nothing
    Friend Shared Property proxyPassword As String = Nothing

    ''' <summary>
    ''' Cleared at the start of each CheckSilentModeData call and returned by GetAdditionalData.
    ''' </summary>
    Friend Shared Property additionalData As System.IO.Stream = Nothing

#End Region

#Region "メソッド"

    ''' <summary>
    ''' サイレントモードを有効化する
    ''' </summary>
    ''' <param name="_password">固定認証パスワード</param>
    ''' <param name="_ignoreWarningFlag">警告レベルエラーを無視する場合         　           True：無視する, False：無視しない(デフォルト値)</param>
    ''' <param name="_proxyUserId">代理操作用ユーザーID　　　　　　　　　　　　           Nothing(デフォルト値)：代理操作を行わない</param>
    ''' <param name="_proxyPassword">代理操作用パスワード　　　　　　　　　　　　    　　　本人案件の代理操作の場合は、本人のパスワードを指定</param>
    Public Shared Sub EnableSilentMode(ByVal _password As String, _
                                      Optional ByVal _ignoreWarningFlag As Boolean = False, _
                                      Optional ByVal _proxyUserId As String = Nothing, _
                                      Optional ByVal _proxyPassword As String = Nothing)

        ' No value is checked here. A blank password is rejected later, and only when an operation
        ' requires login.
        silentModeFlag = True
        password = _password
        ignoreWarningFlag = _ignoreWarningFlag

        proxyUserId = _proxyUserId
        proxyPassword = _proxyPassword

    End Sub

    ''' <summary>
    ''' 追加データを返す
    ''' </summary>
    Public Shared Function GetAdditionalData() As System.IO.Stream
        Return additionalData
    End Function

    ''' <summary>
    ''' サイレントモードのデータを確認する
    ''' </summary>
    ''' <param name="resultClass">結果クラス</param>
    ''' <param name="userId">ユーザーID</param>
    ''' <param name="requiredLoginFlag">ログイン要否</param>
    ''' <returns>False：エラー有り</returns>
    Friend Shared Function CheckSilentModeData(ByVal resultClass As ResultClass.CommonResult, _
                                               ByVal requiredLoginFlag As Boolean, _
                                               Optional ByVal userId As String = Nothing) As Boolean

        ' Cleared before validation, so data left from an earlier call is never returned, even if
        ' this check fails.
        SetAdditionalDataNothing()

        'サイレントモードバリデーション
        If Not ValidateSilentMode(requiredLoginFlag, userId, password, resultClass) Then
            ' Exit Function returns the default False. resultClass has been passed to
            ' Validate.IsBlank to carry the error.
            Exit Function
        End If

        '代理操作用の情報ファイルを作成する
        CreateProxyInfoFile()

        Return True
    End Function

    ''' <summary>
    ''' サイレントモード解除
    ''' </summary>
    Friend Shared Sub DisableSilentMode()

        silentModeFlag = False
        password = Nothing
        ignoreWarningFlag = False

        proxyUserId = Nothing
        proxyPassword = Nothing

        ' Deletion is attempted only when FileExists reports the file.
        Dim pstrProxyInfoFile As String = ConstPath.GCstrInnerProxyInfoFile
        If (FileUtil.FileExists(pstrProxyInfoFile, "情報")) Then
            FileUtil.DeleteFile(pstrProxyInfoFile, "情報")
        End If

    End Sub

    Private Shared Sub SetAdditionalDataNothing()
        additionalData = Nothing
    End Sub

    ''' <summary>
    ''' サイレントモードのバリデーション
    ''' </summary>
    ''' <param name="requiredLoginFlag">ログイン要否 True:要</param>
    ''' <param name="userId">ユーザID</param>
    ''' <param name="password">パスワード</param>
    ''' <param name="resultClass">結果クラス</param>
    ''' <returns>True：OK, False：NG</returns>
    Private Shared Function ValidateSilentMode(ByVal requiredLoginFlag As Boolean, _
                                               ByVal userId As String, _
                                               ByVal password As String, _
                                               ByVal resultClass As ResultClass.CommonResult) As Boolean

        ' When silent mode is off or login is not required, the result is True and no check is
        ' made.
        If silentModeFlag Then
            If requiredLoginFlag Then
                'ユーザーID未入力チェック
                If Validate.IsBlank(userId, resultClass, "ユーザID", Nothing, False) Then
                    Return False
                End If
                'パスワード未入力チェック
                If Validate.IsBlank(password, resultClass, "パスワード", Nothing, False) Then
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Formats the ProxyInfo resource with the proxy user ID as {0} and the proxy password as {1}.
    ''' A Nothing password is rendered as empty text. Any existing file is deleted before the new
    ''' one is written.
    ''' </summary>
    Private Shared Sub CreateProxyInfoFile()
        'サイレントモード時で、代理操作者が設定されている場合
        If SilentModeManager.silentModeFlag AndAlso Not String.IsNullOrWhiteSpace(SilentModeManager.proxyUserId) Then

            '代理操作用のファイル内容を取得
            Dim pstrContents As String = String.Format(My.Resources.ProxyInfo, _
                                                       SilentModeManager.proxyUserId, SilentModeManager.proxyPassword)

            '代理操作用の情報ファイル作成
            Dim pstrProxyInfoFile As String = ConstPath.GCstrInnerProxyInfoFile
            If FileUtil.FileExists(pstrProxyInfoFile, "情報") Then
                FileUtil.DeleteFile(pstrProxyInfoFile, "情報")
            End If
            ' Encoding.UTF8 makes WriteAllText write a byte order mark before the contents.
            File.WriteAllText(pstrProxyInfoFile, pstrContents, System.Text.Encoding.UTF8)
        End If
    End Sub

#End Region

End Class
