Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Windows.Forms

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

        ''' <summary>
        ''' プロキシ認証画面で入力された認証情報(プロセス内で保持)
        ''' </summary>
        Private Shared proxyCredential As NetworkCredential = Nothing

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
            Dim response As New Response
            Dim password As String = Nothing
            If renkeiData Is Nothing Then
                renkeiData = New Dictionary(Of String, String)
            End If

            'パスワード：サイレントモード → セッション → ログイン画面
            If requiredLoginFlag Then
                Dim session As SessionInfo = SessionManager.GetSession(userId)
                If SilentModeManager.silentModeFlag Then
                    password = SilentModeManager.password
                ElseIf session IsNot Nothing Then
                    password = session.password
                Else
                    Using loginForm As New LoginForm
                        loginForm.SendURL = ConstNetwork.URL
                        loginForm.UserId = userId
                        loginForm.ReadOnlyUserId = userIdDisableFlag AndAlso Not String.IsNullOrEmpty(userId)
                        loginForm.SetFocus()
                        If loginForm.ShowDialog() <> DialogResult.OK Then
                            response.CancelFlag = True
                            Return response
                        End If
                        userId = loginForm.UserId
                        password = loginForm.Password
                    End Using
                End If
            End If
            response.UserId = If(userId, String.Empty)

            'プロキシ認証
            Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
            If Not SetProxyCredential(proxy) Then
                response.CancelFlag = True
                Return response
            End If

            If renkeiDelegate IsNot Nothing Then
                renkeiDelegate(renkeiData, response.UserId)
            End If

            '送信データ：処理名、ログイン情報、連携データ
            Dim fields As New List(Of String) From {"processName=" & process.ToString}
            If requiredLoginFlag Then
                fields.Add("userId=" & Uri.EscapeDataString(response.UserId))
                fields.Add("password=" & Uri.EscapeDataString(If(password, String.Empty)))
            End If
            For Each pair As KeyValuePair(Of String, String) In renkeiData
                fields.Add(Uri.EscapeDataString(pair.Key) & "=" & Uri.EscapeDataString(pair.Value))
            Next
            Dim body As Byte() = Encoding.UTF8.GetBytes(String.Join("&", fields))

            Try
                Dim request As HttpWebRequest = CType(WebRequest.Create(ConstNetwork.URL), HttpWebRequest)
                request.Method = "POST"
                request.ContentType = "application/x-www-form-urlencoded; charset=utf-8"
                request.ContentLength = body.Length
                request.Timeout = timeout
                request.ReadWriteTimeout = timeout
                request.Proxy = proxy
                Using stream As Stream = request.GetRequestStream()
                    stream.Write(body, 0, body.Length)
                End Using
                Using webResponse As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                    Dim contentType As String = If(webResponse.ContentType, String.Empty)
                    If Not (contentType.StartsWith("text/xml") OrElse contentType.StartsWith("application/xml")) Then
                        Return ErrorResponse(response, MessageID.ContentType, contentType)
                    End If
                    response.DataSet = New DataSet
                    response.DataSet.ReadXml(webResponse.GetResponseStream())
                End Using
            Catch ex As WebException When ex.Status = WebExceptionStatus.ProtocolError
                Dim statusCode As HttpStatusCode = CType(ex.Response, HttpWebResponse).StatusCode
                If statusCode = HttpStatusCode.ProxyAuthenticationRequired Then
                    proxyCredential = Nothing
                End If
                Return ErrorResponse(response, MessageID.S1DSM2002E, CInt(statusCode).ToString)
            Catch ex As WebException When ex.Status = WebExceptionStatus.Timeout
                Return ErrorResponse(response, MessageID.S1ACM0001E, LabeledEnumAttribute.GetLabel(process))
            Catch ex As WebException
                Return ErrorResponse(response, MessageID.S1DSM2001E, LabeledEnumAttribute.GetLabel(process))
            End Try

            'ログイン結果：利用者エラー(0002)はログイン失敗としてセッションを破棄し、メッセージを表示する
            If requiredLoginFlag Then
                Dim resultRow As DataRow = response.DataSet.Tables("ShoriKekkaJouhou").Rows(0)
                If resultRow(0).ToString = "0002" Then
                    SessionManager.ClearSession(response.UserId)
                    MessageDialog.ShowMessageDialog(resultRow(1).ToString, resultRow(2).ToString)
                Else
                    SessionManager.CreateSession(response.UserId, password)
                End If
            End If

            Return response
        End Function

        ''' <summary>
        ''' 署名ツールの設定(proxyAuth)がプロキシ認証ありの場合、プロキシに認証情報を設定する。
        ''' サイレントモードの代理ユーザ、入力済みの認証情報、プロキシ認証画面の順に使う。
        ''' </summary>
        ''' <returns>False：プロキシ認証画面でキャンセルされた</returns>
        Private Shared Function SetProxyCredential(ByVal proxy As IWebProxy) As Boolean
            Dim proxyAuth As String = Nothing
            If proxy Is Nothing OrElse Not New S1CLOfficeClientSetting().settingDictionary.TryGetValue("proxyAuth", proxyAuth) OrElse proxyAuth <> "1" Then
                Return True
            End If
            If SilentModeManager.silentModeFlag Then
                If Not String.IsNullOrWhiteSpace(SilentModeManager.proxyUserId) Then
                    proxy.Credentials = New NetworkCredential(SilentModeManager.proxyUserId, SilentModeManager.proxyPassword)
                End If
                Return True
            End If
            If proxyCredential Is Nothing Then
                Using proxyForm As New ProxyForm
                    Dim serverUri As New Uri(ConstNetwork.URL)
                    proxyForm.ProxyServerUrl = If(proxy.IsBypassed(serverUri), serverUri, proxy.GetProxy(serverUri)).ToString
                    If proxyForm.ShowDialog() <> DialogResult.OK Then
                        Return False
                    End If
                    proxyCredential = New NetworkCredential(proxyForm.UserId, proxyForm.Password)
                End Using
            End If
            proxy.Credentials = proxyCredential
            Return True
        End Function

        ''' <summary>
        ''' 通信エラーのメッセージを表示し、処理結果情報だけの返却データにする。
        ''' </summary>
        Private Shared Function ErrorResponse(ByVal response As Response, ByVal messageId As MessageID, ByVal ParamArray values() As String) As Response
            Dim message As String = MessageDialog.GetErrorMessage(messageId, values)
            MessageDialog.ShowMessageDialog(messageId.ToString, message)
            response.DataSet = New DataSet
            Dim resultTable As New DataSetLibrary.ShoriKekkaJouhouDataTable
            resultTable.Rows.Add("0003", messageId.ToString, message)
            response.DataSet.Tables.Add(resultTable)
            Return response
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
