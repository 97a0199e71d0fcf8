' Holds what a send call returns: the inherited result, message ID and message (with ~CR turned
' into line breaks), plus arrival number, arrival time, last connection time and an existence
' code.
Namespace ResultClass
    Friend Class SendResultData
        Inherits CommonResult

        ''' <summary>
        ''' 副サービス毎に保持する到達番号.
        ''' </summary>
        Friend Property arriveNo As String = Nothing

        ''' <summary>
        ''' The login ID and password travel with the result as plain strings and stay Nothing
        ''' unless set.
        ''' </summary>
        Friend Property userID As String = Nothing

        Friend Property password As String = Nothing

        ''' <summary>
        ''' 最終接続日時.
        ''' </summary>
        Friend Property lastConnectTime As String = Nothing

        ''' <summary>
        ''' 存在フラグ.
        ''' </summary>
        Friend Property existCode As String = Nothing

        ''' <summary>
        ''' 到達日時.
        ''' </summary>
        Friend Property arriveDate As DateTime = DateTime.MinValue

        ''' <summary>
        ''' ログインエラーがあるか.
        ''' </summary>
        Friend Property HasLoginError As Boolean = False

    End Class
End Namespace
