Namespace Common

    ''' <summary>
    ''' 電子請求受付システムとの通信を行うクラス
    ''' </summary>
    Friend Class NetworkLogic

        ''' <summary>
        ''' サーバからの返却データ
        ''' </summary>
        Friend Class Response

            ''' <summary>
            ''' ログイン等をキャンセルした場合True
            ''' </summary>
            Friend Property CancelFlag As Boolean = False

            ''' <summary>
            ''' サーバから返却されたデータ。テーブル名・カラム名は型付きデータセットと同じ(処理結果情報はShoriKekkaJouhou)
            ''' </summary>
            Friend Property DataSet As DataSet = Nothing

            ''' <summary>
            ''' 送信に使用したユーザID
            ''' </summary>
            Friend Property UserId As String = Nothing

        End Class

        Private Sub New()
        End Sub

        ''' <summary>
        ''' 連携データを設定する。既存のキーは上書きし、値がNothingの場合はキーを送らない。
        ''' </summary>
        ''' <param name="dic">連携データ</param>
        ''' <param name="key">キー</param>
        ''' <param name="value">値</param>
        Friend Shared Sub SettingDictionary(ByVal dic As Dictionary(Of String, String), ByVal key As String, ByVal value As String)
            If value Is Nothing Then
                dic.Remove(key)
            Else
                dic(key) = value
            End If
        End Sub

        ''' <summary>
        ''' 電子請求受付システムへ処理を要求し、返却データを返す。
        ''' </summary>
        ''' <param name="process">要求する処理</param>
        ''' <param name="renkeiData">連携データ(Nothing可)</param>
        ''' <param name="userId">ユーザID</param>
        ''' <param name="requiredLoginFlag">ログイン要否</param>
        ''' <param name="userIdDisableFlag">ユーザID編集不可フラグ</param>
        ''' <param name="renkeiDelegate">ユーザ確定後、送信前に連携データを編集する処理(Nothing可)</param>
        ''' <param name="timeout">タイムアウト(ms)</param>
        Friend Shared Function CallSendShoriJoho(ByVal process As ProcessName, ByVal renkeiData As Dictionary(Of String, String), ByVal userId As String, ByVal requiredLoginFlag As Boolean, ByVal userIdDisableFlag As Boolean, ByVal renkeiDelegate As RenkeiDataDelegate, ByVal timeout As Integer) As Response
            ' The body comes with issue 5 (the server exchange).
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' 送信クライアントを起動して請求情報を署名・送信する。
        ''' </summary>
        Friend Shared Function SendSeikyuJoho(ByVal jigyoshoNo As String, ByVal todofukenNo As String, ByVal soshinFilePathList As List(Of String), ByVal shoriTaishoNengetsu As String, ByVal seikyuKubun As String, ByVal serviceTeikyoNengetsuList As List(Of String), ByVal shoruiMeiCountDic As Dictionary(Of String, Integer), ByVal dataShubetsuHaveDic As Dictionary(Of String, List(Of String)), ByVal userId As String, ByVal userIdDisableFlag As Boolean, ByVal version As String) As ResultClass.SendResultData
            ' The body comes with issue 6 (the send through the sending client).
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
