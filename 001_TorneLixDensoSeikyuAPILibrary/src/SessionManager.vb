''' <summary>
''' Keeps one SessionInfo per user ID in a shared dictionary. CreateSession reuses an existing entry
''' or adds a new one, then overwrites its timeout and password and restarts its stopwatch, so
''' calling it again renews the session. The two-argument overload takes the timeout from
''' ConstNetwork.GCintSessionTimeOutValue. GetSession returns an entry only while it has not timed
''' out. It removes an expired entry when it finds one, so later calls also return Nothing until the
''' session is created again. GetSession and ClearSession do nothing for a null or empty ID, but
''' CreateSession does not check the ID.
''' </summary>
Friend Class SessionManager

#Region "メンバー変数"

    Private Shared sessionDictionary As New Dictionary(Of String, SessionInfo)

#End Region

#Region "メソッド"

    ''' <summary>
    ''' セッションを作成する
    ''' </summary>
    ''' <param name="userId">ユーザーID</param>
    ''' <param name="password">パスワード</param>
    ''' <returns>セッション</returns>
    Friend Shared Function CreateSession(ByVal userId As String, _
                                         ByVal password As String) As SessionInfo

        Return CreateSession(userId, password, ConstNetwork.GCintSessionTimeOutValue)

    End Function

    ''' <summary>
    ''' セッションを作成する
    ''' </summary>
    ''' <param name="userId">ユーザーID</param>
    ''' <param name="password">パスワード</param>
    ''' <returns>セッション</returns>
    Friend Shared Function CreateSession(ByVal userId As String, _
                                         ByVal password As String, _
                                         ByVal timeOutValue As Long) As SessionInfo

        Dim lobjSessionInfo As SessionInfo = Nothing
        If Not SessionManager.sessionDictionary.ContainsKey(userId) Then
            '既存セッションがない場合
            lobjSessionInfo = New SessionInfo()
            SessionManager.sessionDictionary.Add(userId, lobjSessionInfo)
        Else
            '既存セッションがある場合
            lobjSessionInfo = SessionManager.sessionDictionary(userId)
        End If

        'セッションタイムアウト設定
        lobjSessionInfo.timeOutValu = timeOutValue

        'パスワード設定
        lobjSessionInfo.password = password

        'セッションの開始
        lobjSessionInfo.StartSession()

        Return lobjSessionInfo
    End Function

    ''' <summary>
    ''' セッションを取得する
    ''' </summary>
    ''' <param name="userId">ユーザーID</param>
    ''' <returns>セッション(取得できなかった場合はNothing)</returns>
    ''' <remarks>
    ''' ユーザーIDに紐づくセッションが存在し、セッションタイムアウト内の場合のみセッションを取得できる
    ''' </remarks>
    Friend Shared Function GetSession(ByRef userId As String) As SessionInfo

        If String.IsNullOrEmpty(userId) Then
            Return Nothing
        End If

        If SessionManager.sessionDictionary.ContainsKey(userId) Then
            If Not SessionManager.sessionDictionary(userId).IsSessionTimeOut() Then
                'タイムアウト内
                Return SessionManager.sessionDictionary(userId)
            Else
                'タイムアウト
                SessionManager.sessionDictionary.Remove(userId)
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' セッションを解放する
    ''' </summary>
    ''' <param name="userId">ユーザーID</param>
    Friend Shared Sub ClearSession(ByVal userId As String)

        If String.IsNullOrEmpty(userId) Then
            Exit Sub
        End If

        If SessionManager.sessionDictionary.ContainsKey(userId) Then
            SessionManager.sessionDictionary.Remove(userId)
        End If

    End Sub

#End Region

End Class
