''' <summary>
''' Holds a password and a timeout in milliseconds for one session. StartSession resets and restarts
''' the stopwatch. IsSessionTimeOut returns True only once the elapsed time is strictly greater than
''' timeOutValu, so with a timeout of 0 any elapsed millisecond counts as expired.
''' </summary>
Friend Class SessionInfo

#Region "メンバー変数"


    Friend Property password As String

    Friend Property timeOutValu As Long = 0

    Private stopWatchForSession As New Stopwatch

#End Region

#Region "メソッド"

    ''' <summary>
    ''' セッション開始
    ''' </summary>
    Friend Sub StartSession()
        Me.stopWatchForSession.Reset()
        Me.stopWatchForSession.Start()
    End Sub

    ''' <summary>
    ''' セッションタイムアウトを確認する
    ''' </summary>
    ''' <returns>
    ''' True:セッションタイムアウト、False:セッションタイムアウトしていない
    ''' </returns>
    Friend Function IsSessionTimeOut() As Boolean
        If Me.stopWatchForSession.ElapsedMilliseconds > Me.timeOutValu Then
            Return True
        End If

        Return False
    End Function

#End Region

End Class
