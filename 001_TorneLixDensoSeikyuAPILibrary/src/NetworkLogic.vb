Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Xml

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

        ''' <summary>
        ''' Every member is Shared, so instances are never created.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' 連携データを設定する。既存のキーは上書きし、値がNothingの場合はキーを送らない。
        ''' </summary>
        ''' <param name="dic">連携データ</param>
        ''' <param name="key">キー</param>
        ''' <param name="value">値</param>
        Friend Shared Sub SettingDictionary(ByVal dic As Dictionary(Of String, String), ByVal key As String, ByVal value As String)
            ' Nothing removes any earlier value, so CallSendShoriJoho sends no field for that key.
            ' An empty string, by contrast, is kept and sent as "key=".
            If value Is Nothing Then
                dic.Remove(key)
            Else
                ' Indexer assignment adds or overwrites, so setting the same key twice keeps only
                ' the last value.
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
            ' One Response is filled on every path. Early returns hand it back either with
            ' CancelFlag set or with the error DataSet from ErrorResponse.
            Dim response As New Response
            Dim password As String = Nothing
            ' A Nothing argument becomes an empty dictionary, so the delegate and the encoding
            ' loop need no checks. When a dictionary is given, that same object is passed to the
            ' delegate.
            If renkeiData Is Nothing Then
                renkeiData = New Dictionary(Of String, String)
            End If

            'パスワード：サイレントモード → セッション → ログイン画面
            If requiredLoginFlag Then
                ' The session is looked up by the incoming userId. In silent mode it is fetched,
                ' but its password is not used.
                Dim session As SessionInfo = SessionManager.GetSession(userId)
                If SilentModeManager.silentModeFlag Then
                    password = SilentModeManager.password
                ElseIf session IsNot Nothing Then
                    password = session.password
                Else
                    ' The form appears only when neither silent mode nor a session supplies a
                    ' password. The ID is read-only only if userIdDisableFlag is set and an ID was
                    ' passed in; an empty ID stays editable even with the flag.
                    Using loginForm As New LoginForm
                        loginForm.SendURL = ConstNetwork.URL
                        loginForm.UserId = userId
                        loginForm.ReadOnlyUserId = userIdDisableFlag AndAlso Not String.IsNullOrEmpty(userId)
                        loginForm.SetFocus()
                        ' Any result other than OK returns at once with CancelFlag True and no
                        ' DataSet. This happens before any proxy prompt or network traffic.
                        If loginForm.ShowDialog() <> DialogResult.OK Then
                            response.CancelFlag = True
                            Return response
                        End If
                        ' The ID typed on the form replaces the argument. The request, the
                        ' delegate and the session created later all use it.
                        userId = loginForm.UserId
                        password = loginForm.Password
                    End Using
                End If
            End If
            ' Nothing becomes an empty string, so the delegate, the escaped field and the session
            ' calls never receive Nothing.
            response.UserId = If(userId, String.Empty)

            'プロキシ認証
            Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
            ' This runs whether or not login is required. Cancelling the proxy form also returns
            ' with CancelFlag True, after the login password has already been collected.
            If Not SetProxyCredential(proxy) Then
                response.CancelFlag = True
                Return response
            End If

            ' The delegate sees the final user ID and may add, overwrite or remove keys before
            ' they are encoded.
            If renkeiDelegate IsNot Nothing Then
                renkeiDelegate(renkeiData, response.UserId)
            End If

            '送信データ：処理名、ログイン情報、連携データ
            Dim fields As New List(Of String) From {"processName=" & process.ToString}
            If requiredLoginFlag Then
                ' Percent-encoding keeps characters such as & or = from splitting fields. For
                ' example, the password a&b is sent as password=a%26b.
                fields.Add("userId=" & Uri.EscapeDataString(response.UserId))
                fields.Add("password=" & Uri.EscapeDataString(If(password, String.Empty)))
            End If
            ' Keys and values are escaped alike. A value of Nothing would make EscapeDataString
            ' throw, and SettingDictionary keeps such values out by removing the key.
            For Each pair As KeyValuePair(Of String, String) In renkeiData
                fields.Add(Uri.EscapeDataString(pair.Key) & "=" & Uri.EscapeDataString(pair.Value))
            Next
            ' The body is UTF-8 to match the charset in ContentType. ContentLength is the byte
            ' count, not the character count, so multibyte Japanese text is sized correctly.
            Dim body As Byte() = Encoding.UTF8.GetBytes(String.Join("&", fields))

            Try
                Dim request As HttpWebRequest = CType(WebRequest.Create(ConstNetwork.URL), HttpWebRequest)
                request.Method = "POST"
                request.ContentType = "application/x-www-form-urlencoded; charset=utf-8"
                request.ContentLength = body.Length
                ' Both values are the caller's milliseconds. Timeout covers waiting for the
                ' response, and ReadWriteTimeout covers writing the body and reading the XML.
                request.Timeout = timeout
                request.ReadWriteTimeout = timeout
                ' This is the same proxy object that SetProxyCredential gave credentials to.
                request.Proxy = proxy
                ' The body must be written and the stream closed before GetResponse is called.
                Using stream As Stream = request.GetRequestStream()
                    stream.Write(body, 0, body.Length)
                End Using
                Using webResponse As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                    Dim contentType As String = If(webResponse.ContentType, String.Empty)
                    ' Only XML types are parsed. Anything else, such as an HTML page from a proxy,
                    ' becomes an error response that quotes the received type. A missing content
                    ' type becomes empty and is also rejected.
                    If Not (contentType.StartsWith("text/xml") OrElse contentType.StartsWith("application/xml")) Then
                        Return ErrorResponse(response, MessageID.ContentType, contentType)
                    End If
                    response.DataSet = New DataSet
                    ' ReadXml infers the tables from element names, so the DataSet is untyped, and
                    ' callers find the result table by the name ShoriKekkaJouhou. Exceptions other
                    ' than WebException, for example from parsing, are not caught below.
                    response.DataSet.ReadXml(webResponse.GetResponseStream())
                End Using
            Catch ex As WebException When ex.Status = WebExceptionStatus.ProtocolError
                Dim statusCode As HttpStatusCode = CType(ex.Response, HttpWebResponse).StatusCode
                ' A 407 drops the cached proxy credential, so the next call shows the proxy form
                ' again instead of resending the rejected values.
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
                ' Only the first row is checked, with columns read by position: 0 result code, 1
                ' message ID, 2 message text.
                Dim resultRow As DataRow = response.DataSet.Tables("ShoriKekkaJouhou").Rows(0)
                ' Only code 0002 clears the session. Every other code stores the password used, so
                ' the next call for this user skips the login form. Error responses returned above
                ' never reach this block, so a failed request leaves the session as it was.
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
            ' Credentials are set only when a proxy exists and the setting proxyAuth is exactly
            ' "1". A missing key or any other value returns True without touching the proxy.
            If proxy Is Nothing OrElse Not New S1CLOfficeClientSetting().settingDictionary.TryGetValue("proxyAuth", proxyAuth) OrElse proxyAuth <> "1" Then
                Return True
            End If
            ' Silent mode never shows a form and neither reads nor writes the cached
            ' proxyCredential. Credentials are set only when a proxy user ID is configured;
            ' otherwise the proxy is used as it is.
            If SilentModeManager.silentModeFlag Then
                If Not String.IsNullOrWhiteSpace(SilentModeManager.proxyUserId) Then
                    proxy.Credentials = New NetworkCredential(SilentModeManager.proxyUserId, SilentModeManager.proxyPassword)
                End If
                Return True
            End If
            ' The form appears the first time in the process, or after a 407 cleared the cache.
            ' Later calls reuse the stored credential.
            If proxyCredential Is Nothing Then
                Using proxyForm As New ProxyForm
                    Dim serverUri As New Uri(ConstNetwork.URL)
                    ' Shows where the request would really go: the server URL itself when the
                    ' proxy bypasses it, otherwise the proxy chosen for that URL.
                    proxyForm.ProxyServerUrl = If(proxy.IsBypassed(serverUri), serverUri, proxy.GetProxy(serverUri)).ToString
                    If proxyForm.ShowDialog() <> DialogResult.OK Then
                        ' False makes CallSendShoriJoho return with CancelFlag set. The cache
                        ' stays Nothing, so the form appears again on the next call.
                        Return False
                    End If
                    ' Stored in the Shared field only after OK, and kept for the rest of the
                    ' process unless a 407 clears it.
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
            ' The text is built once and used for both the dialog and the table row, so what the
            ' user saw matches what the caller reads.
            Dim message As String = MessageDialog.GetErrorMessage(messageId, values)
            MessageDialog.ShowMessageDialog(messageId.ToString, message)
            ' A new DataSet holding only a ShoriKekkaJouhou table gives callers the same table
            ' name and column order as a server reply.
            response.DataSet = New DataSet
            Dim resultTable As New DataSetLibrary.ShoriKekkaJouhouDataTable
            ' Values fill KekkaCode, MessageID and MessageNaiyou by position. Every error built
            ' here carries result code 0003 and the message ID's name, for example S1DSM2001E.
            resultTable.Rows.Add("0003", messageId.ToString, message)
            response.DataSet.Tables.Add(resultTable)
            Return response
        End Function

        ''' <summary>
        ''' 送信クライアントの組み込み鍵のSHA-256ダイジェスト(送信クライアントが組み込み鍵から作るAES鍵)。Key.datの共通鍵はこの鍵で暗号化する。
        ''' </summary>
        Private Shared ReadOnly clientKeyDigest As Byte() = Convert.FromBase64String("6US0NGMf73ms5LjNY9kGf5d0ev/mJklGhBoOMLcak7c=")

        ''' <summary>
        ''' 送信クライアントを起動して請求情報を署名・送信する。
        ''' 受け渡しファイルを共通鍵で暗号化して作業フォルダに置き、送信クライアントの終了を待って結果を読む。
        ''' </summary>
        Friend Shared Function SendSeikyuJoho(ByVal jigyoshoNo As String, ByVal todofukenNo As String, ByVal soshinFilePathList As List(Of String), ByVal shoriTaishoNengetsu As String, ByVal seikyuKubun As String, ByVal serviceTeikyoNengetsuList As List(Of String), ByVal shoruiMeiCountDic As Dictionary(Of String, Integer), ByVal dataShubetsuHaveDic As Dictionary(Of String, List(Of String)), ByVal userId As String, ByVal userIdDisableFlag As Boolean, ByVal version As String) As ResultClass.SendResultData
            ' userID starts as the argument and password as empty. A login result file from the
            ' client replaces both later.
            Dim result As New ResultClass.SendResultData With {.userID = If(userId, String.Empty), .password = String.Empty}

            'パスワード：サイレントモード → セッション(どちらも無ければ送信クライアントのログイン画面で入力する)
            Dim password As String = String.Empty
            ' The session is looked up by the original userId even in silent mode. If the client
            ' logs in as someone else, that ID comes back through the login result file.
            Dim session As SessionInfo = SessionManager.GetSession(userId)
            If SilentModeManager.silentModeFlag Then
                password = SilentModeManager.password
            ElseIf session IsNot Nothing Then
                password = session.password
            End If

            '作業フォルダ(前回の受け渡しファイルは消す)
            Dim folder As String = ConstPath.GCstrS1CLClientFolder
            ' Deleting and recreating the folder gives the client an empty one, so any file read
            ' back later was written during this run.
            If FileUtil.FolderExists(folder, "送信クライアント作業フォルダ") Then
                FileUtil.DeleteFolder(folder, "送信クライアント作業フォルダ")
            End If
            FileUtil.CreateFolder(folder, "送信クライアント作業フォルダ")

            '共通鍵：Key.datには送信クライアントの組み込み鍵で暗号化して置く
            Dim secretKey(31) As Byte
            ' secretKey(31) holds 32 bytes, the AES-256 key size. A new key is drawn from a
            ' cryptographic generator for every send, and it encrypts every hand-off file and
            ' decrypts the client's results.
            Using rng As RandomNumberGenerator = RandomNumberGenerator.Create()
                rng.GetBytes(secretKey)
            End Using
            ' The key file is the only file encrypted with clientKeyDigest instead of secretKey.
            ' The client recovers secretKey from it first and then reads the other files.
            FileUtil.CreateFile(Path.Combine(folder, ConstSend.GCstrKeyFileName), EncryptForClient(clientKeyDigest, secretKey), ConstSend.GCstrKeyFileName)

            '構成管理情報、添付ファイル一覧、ログイン情報、Proxy認証情報、OFFICE申請ファイル
            Dim targetXml As New StringBuilder(ConstSend.GCstrTargetXmlTag01Start)
            ' Elements are numbered from 1 by appending the index to a tag prefix; for example,
            ' the second path gets tags ending in "2>". CreateDefineXml numbers the same list in
            ' the same order, so file N refers to the same path in both files.
            For i As Integer = 1 To soshinFilePathList.Count
                targetXml.Append(ConstSend.GCstrTargetXmlTag02Start & i & ">" & XmlUtil.ConvertEscapeString(soshinFilePathList(i - 1)) & ConstSend.GCstrTargetXmlTag02End & i & ">")
            Next
            targetXml.Append(ConstSend.GCstrTargetXmlTag01End)
            ' Carries the original user ID and a password that may be empty. The fourth element
            ' passes userIdDisableFlag as TRUE or FALSE.
            Dim loginXml As String = ConstSend.GCstrLoginInfoXmlTag01Start &
                ConstSend.GCstrLoginInfoXmlTag02Start & XmlUtil.ConvertEscapeString(result.userID) & ConstSend.GCstrLoginInfoXmlTag02End &
                ConstSend.GCstrLoginInfoXmlTag03Start & XmlUtil.ConvertEscapeString(password) & ConstSend.GCstrLoginInfoXmlTag03End &
                ConstSend.GCstrLoginInfoXmlTag04Start & If(userIdDisableFlag, "TRUE", "FALSE") & ConstSend.GCstrLoginInfoXmlTag04End &
                ConstSend.GCstrLoginInfoXmlTag01End
            ' Each hand-off file is encrypted with the same secretKey but gets its own random IV
            ' from EncryptForClient.
            WriteClientFile(folder, ConstSend.GCXmlDefineEncXMLName, secretKey, CreateDefineXml(jigyoshoNo, todofukenNo, soshinFilePathList, shoriTaishoNengetsu, seikyuKubun, serviceTeikyoNengetsuList, shoruiMeiCountDic, dataShubetsuHaveDic, version))
            WriteClientFile(folder, ConstSend.GCXmlTargetEncXMLName, secretKey, targetXml.ToString)
            WriteClientFile(folder, ConstSend.GCXmlLoginInfoEncXMLName, secretKey, loginXml)
            ' The same flag guards the proxy parameter element below, so the client is only
            ' pointed at a proxy file that was actually written.
            Dim hasProxyInfo As Boolean = FileUtil.FileExists(ConstPath.GCstrInnerProxyInfoFile, "情報")
            If hasProxyInfo Then
                WriteClientFile(folder, ConstSend.GCXmlProxyInfoEncXMLName, secretKey, FileUtil.ReadFile(ConstPath.GCstrInnerProxyInfoFile))
            End If
            ' Even empty text is encrypted: the IV plus one padded block gives a 32-byte file, not
            ' an empty one.
            WriteClientFile(folder, ConstSend.GCstrFileNameDummy, secretKey, String.Empty)

            '起動パラメタ
            Dim paramXml As New StringBuilder(ConstSend.GCstrParameterXmlTag13Start)
            ' ParameterElement escapes each value. The output paths listed here (result, login
            ' result, reception result, error info) are where SetResultSendSeikyuJoho later looks.
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag01Start, Path.Combine(folder, ConstSend.GCstrFileNameDummy), ConstSend.GCstrParameterXmlTag01End))
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag02Start, Path.Combine(folder, ConstSend.GCXmlDefineEncXMLName), ConstSend.GCstrParameterXmlTag02End))
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag03Start, Path.Combine(folder, ConstSend.GCstrKeyFileName), ConstSend.GCstrParameterXmlTag03End))
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag04Start, Path.Combine(folder, ConstSend.GCXmlTargetEncXMLName), ConstSend.GCstrParameterXmlTag04End))
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag07Start, todofukenNo, ConstSend.GCstrParameterXmlTag07End))
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag08Start, ConstSend.GCstrTetsudukiID, ConstSend.GCstrParameterXmlTag08End))
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag09Start, ConstSend.GCstrProcedureVersion01, ConstSend.GCstrParameterXmlTag09End))
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag10Start, ConstSend.GCstrProcedureVersion02, ConstSend.GCstrParameterXmlTag10End))
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag11Start, ConstSend.GCstrRenkeiShubetsu, ConstSend.GCstrParameterXmlTag11End))
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag12Start, Path.Combine(folder, ConstSend.GCstrS1CLClientResultFileName), ConstSend.GCstrParameterXmlTag12End))
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag14Start, Path.Combine(folder, ConstSend.GCXmlLoginInfoEncXMLName), ConstSend.GCstrParameterXmlTag14End))
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag15Start, Path.Combine(folder, ConstSend.GCstrS1CLClientResultShomeiToolFileName), ConstSend.GCstrParameterXmlTag15End))
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag16Start, Path.Combine(folder, ConstSend.GCstrS1CLClientResultSeikyuUketsukeEncFileName), ConstSend.GCstrParameterXmlTag16End))
            If hasProxyInfo Then
                paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag17Start, Path.Combine(folder, ConstSend.GCXmlProxyInfoEncXMLName), ConstSend.GCstrParameterXmlTag17End))
            End If
            ' This is the same server URL that CallSendShoriJoho posts to.
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag18Start, ConstNetwork.URL, ConstSend.GCstrParameterXmlTag18End))
            paramXml.Append(ParameterElement(ConstSend.GCstrParameterXmlTag19Start, Path.Combine(folder, ConstSend.GCstrErrorFileName), ConstSend.GCstrParameterXmlTag19End))
            paramXml.Append(ConstSend.GCstrParameterXmlTag13End)
            Dim paramPath As String = Path.Combine(folder, ConstSend.GCstrParameterFileName)
            ' Unlike the hand-off files, the parameter file is not passed through
            ' EncryptForClient.
            XmlUtil.WriteXml(paramPath, paramXml.ToString)

            '送信クライアントを起動し、終了を待つ(サイレントモードは /s、警告無視は /s /i)
            Dim arguments As String = """" & paramPath & """"
            If SilentModeManager.silentModeFlag Then
                arguments &= If(SilentModeManager.ignoreWarningFlag, ConstSend.GCstrOptionSilentModeIgnoreWarning, ConstSend.GCstrOptionSilentMode)
            End If
            Dim exitCode As Integer
            ' The client path comes from the registry. WaitForExit blocks the calling thread, a UI
            ' thread included, until the client ends.
            Using proc As Process = Process.Start(RegistryUtil.GetValue(RegistryUtil.GCstrKeyS1CLOfficeClient, RegistryUtil.GCstrValueNamePath), arguments)
                proc.WaitForExit()
                exitCode = proc.ExitCode
            End Using

            ' Results must be read before the next line deletes the folder that holds every output
            ' file.
            SetResultSendSeikyuJoho(folder, secretKey, exitCode, result)
            ' The key file and all encrypted files go with the folder. If an exception escapes the
            ' result reading, this line is skipped, and the next send removes the folder at its
            ' start.
            FileUtil.DeleteFolder(folder, "送信クライアント作業フォルダ")
            Return result
        End Function

        ''' <summary>
        ''' 構成管理情報XML(Define.xml)：申請書情報にキー情報、添付書類、件数情報、バージョンを持つ。空白は入れない(署名対象になるため)。
        ''' </summary>
        Private Shared Function CreateDefineXml(ByVal jigyoshoNo As String, ByVal todofukenNo As String, ByVal soshinFilePathList As List(Of String), ByVal shoriTaishoNengetsu As String, ByVal seikyuKubun As String, ByVal serviceTeikyoNengetsuList As List(Of String), ByVal shoruiMeiCountDic As Dictionary(Of String, Integer), ByVal dataShubetsuHaveDic As Dictionary(Of String, List(Of String)), ByVal version As String) As String
            ' Tags are joined with no whitespace between them. Caller strings are escaped, while
            ' constants, seikyuKubun and the counts are inserted unchanged.
            Dim xml As New StringBuilder
            xml.Append(ConstSend.GCstrDefineXmlTag01Start & ConstSend.GCstrDefineXmlTag14Start & ConstSend.GCstrDefineXmlTag15Start)
            xml.Append(ConstSend.GCstrDefineXmlTag75Start & ConstSend.GCstrTetsudukiID & ConstSend.GCstrDefineXmlTag75End)
            xml.Append(ConstSend.GCstrDefineXmlTag06Start & ConstSend.GCstrTetsudukiMei & ConstSend.GCstrDefineXmlTag06End)
            xml.Append(ConstSend.GCstrDefineXmlTag16Start & ConstSend.GCstrTetsudukiID & ConstSend.GCstrDefineXmlTag16End)
            xml.Append(ConstSend.GCstrDefineXmlTag17Start & ConstSend.GCstrProcedureVersion01 & ConstSend.GCstrDefineXmlTag17End)
            xml.Append(ConstSend.GCstrDefineXmlTag19Start & ConstSend.GCstrPageNo & ConstSend.GCstrDefineXmlTag19End)
            xml.Append(ConstSend.GCstrDefineXmlTag23Start & ConstSend.GCstrShinseiBi & ConstSend.GCstrDefineXmlTag23End)

            'キー情報：請求先連合会、事業所番号、請求年月、テスト請求有無(1：テスト 0：本番)、サービス提供年月毎の事業所マスタチェック
            xml.Append(ConstSend.GCstrDefineXmlTag24Start)
            xml.Append(ConstSend.GCstrDefineXmlTag25Start & XmlUtil.ConvertEscapeString(todofukenNo) & ConstSend.GCstrDefineXmlTag25End)
            xml.Append(ConstSend.GCstrDefineXmlTag26Start & XmlUtil.ConvertEscapeString(jigyoshoNo) & ConstSend.GCstrDefineXmlTag26End)
            xml.Append(ConstSend.GCstrDefineXmlTag27Start & XmlUtil.ConvertEscapeString(shoriTaishoNengetsu) & ConstSend.GCstrDefineXmlTag27End)
            xml.Append(ConstSend.GCstrDefineXmlTag28Start & seikyuKubun & ConstSend.GCstrDefineXmlTag28End)
            ' Each service month gets its own group, repeating jigyoshoNo. An empty list writes
            ' none.
            For Each serviceTeikyoNengetsu As String In serviceTeikyoNengetsuList
                xml.Append(ConstSend.GCstrDefineXmlTag32Start & ConstSend.GCstrDefineXmlTag33Start & XmlUtil.ConvertEscapeString(jigyoshoNo) & ConstSend.GCstrDefineXmlTag33End)
                xml.Append(ConstSend.GCstrDefineXmlTag34Start & XmlUtil.ConvertEscapeString(serviceTeikyoNengetsu) & ConstSend.GCstrDefineXmlTag34End & ConstSend.GCstrDefineXmlTag32End)
            Next
            xml.Append(ConstSend.GCstrDefineXmlTag24End)

            '添付書類(添付ファイル一覧のファイルN毎に、書類名、データ種別、ファイル名)
            Dim shoruiMei As New StringBuilder(ConstSend.GCstrDefineXmlTag70Start)
            Dim dataShubetsu As New StringBuilder(ConstSend.GCstrDefineXmlTag85Start)
            Dim fileMei As New StringBuilder(ConstSend.GCstrDefineXmlTag76Start)
            ' Three builders are filled in one pass, so document name N, data type N and file name
            ' N all describe the Nth path.
            For i As Integer = 1 To soshinFilePathList.Count
                Dim fileName As String = Path.GetFileName(soshinFilePathList(i - 1))
                ' The lookup uses the file name alone, so every file name must be a key, or
                ' KeyNotFoundException is thrown. Two paths with the same file name share one
                ' entry. Index 0 is the data type and index 1 the document name.
                Dim haveDataShubetsu As List(Of String) = dataShubetsuHaveDic(fileName)
                shoruiMei.Append(ConstSend.GCstrDefineXmlTag71Start & i & ">" & XmlUtil.ConvertEscapeString(haveDataShubetsu(1)) & ConstSend.GCstrDefineXmlTag71End & i & ">")
                dataShubetsu.Append(ConstSend.GCstrDefineXmlTag86Start & i & ">" & XmlUtil.ConvertEscapeString(haveDataShubetsu(0)) & ConstSend.GCstrDefineXmlTag86End & i & ">")
                fileMei.Append(ConstSend.GCstrDefineXmlTag77Start & i & ">" & XmlUtil.ConvertEscapeString(fileName) & ConstSend.GCstrDefineXmlTag77End & i & ">")
            Next
            ' Each builder gets its end tag before being appended, giving the order: document
            ' names, data types, file names.
            xml.Append(shoruiMei.Append(ConstSend.GCstrDefineXmlTag70End)).Append(dataShubetsu.Append(ConstSend.GCstrDefineXmlTag85End)).Append(fileMei.Append(ConstSend.GCstrDefineXmlTag76End))

            '件数情報(請求書類名N、件数N)
            xml.Append(ConstSend.GCstrDefineXmlTag79Start)
            Dim no As Integer = 0
            ' Numbering starts at 1 and follows the dictionary's enumeration order. For example,
            ' two entries give name1/count1 and name2/count2.
            For Each shoruiMeiCount As KeyValuePair(Of String, Integer) In shoruiMeiCountDic
                no += 1
                xml.Append(ConstSend.GCstrDefineXmlTag80Start & no & ">" & XmlUtil.ConvertEscapeString(shoruiMeiCount.Key) & ConstSend.GCstrDefineXmlTag80End & no & ">")
                xml.Append(ConstSend.GCstrDefineXmlTag82Start & no & ">" & shoruiMeiCount.Value & ConstSend.GCstrDefineXmlTag82End & no & ">")
            Next
            xml.Append(ConstSend.GCstrDefineXmlTag79End)

            ' A version of Nothing is written as an empty element.
            xml.Append(ConstSend.GCstrDefineXmlTag83Start & XmlUtil.ConvertEscapeString(If(version, String.Empty)) & ConstSend.GCstrDefineXmlTag83End)
            ' The installer version comes from VersionUtil, separate from the version argument.
            xml.Append(ConstSend.GCstrDefineXmlTag89Start & XmlUtil.ConvertEscapeString(VersionUtil.GetDSInstallerVersion()) & ConstSend.GCstrDefineXmlTag89End)
            xml.Append(ConstSend.GCstrDefineXmlTag15End & ConstSend.GCstrDefineXmlTag14End & ConstSend.GCstrDefineXmlTag01End)
            Return xml.ToString
        End Function

        Private Shared Function ParameterElement(ByVal startTag As String, ByVal value As String, ByVal endTag As String) As String
            ' Only the value is escaped; the tags are inserted unchanged.
            Return startTag & XmlUtil.ConvertEscapeString(value) & endTag
        End Function

        ''' <summary>
        ''' 受け渡しファイルを共通鍵で暗号化して作業フォルダに書く
        ''' </summary>
        Private Shared Sub WriteClientFile(ByVal folder As String, ByVal fileName As String, ByVal secretKey As Byte(), ByVal text As String)
            ' The text is encoded as UTF-8 before encryption, so the client must decode it as
            ' UTF-8.
            FileUtil.CreateFile(Path.Combine(folder, fileName), EncryptForClient(secretKey, Encoding.UTF8.GetBytes(text)), fileName)
        End Sub

        ''' <summary>
        ''' 送信クライアントとの暗号化(AES-256-CBC、先頭16バイトがIV)
        ''' </summary>
        Private Shared Function EncryptForClient(ByVal key As Byte(), ByVal data As Byte()) As Byte()
            Try
                Using aes As Aes = Aes.Create()
                    aes.Key = key
                    ' A new random IV on every call means the same text encrypts to different
                    ' bytes each time.
                    aes.GenerateIV()
                    Using encryptor As ICryptoTransform = aes.CreateEncryptor()
                        ' The output is the 16-byte IV followed by the ciphertext, with PKCS7
                        ' padding by default. For example, 20 input bytes give 16 + 32 = 48 bytes.
                        Return aes.IV.Concat(encryptor.TransformFinalBlock(data, 0, data.Length)).ToArray()
                    End Using
                End Using
            Catch ex As CryptographicException
                ' A key that is not 16, 24 or 32 bytes already fails on assignment with
                ' CryptographicException. It is wrapped here, with the original as the inner
                ' exception.
                Throw New CryptException("送信クライアントに渡すファイルを暗号化できませんでした。", ex)
            End Try
        End Function

        Private Shared Function DecryptFromClient(ByVal key As Byte(), ByVal data As Byte()) As Byte()
            Try
                Using aes As Aes = Aes.Create()
                    aes.Key = key
                    ' The first 16 bytes are taken as the IV, matching the layout EncryptForClient
                    ' writes. The rest is the ciphertext.
                    aes.IV = data.Take(16).ToArray()
                    Using decryptor As ICryptoTransform = aes.CreateDecryptor()
                        Return decryptor.TransformFinalBlock(data, 16, data.Length - 16)
                    End Using
                End Using
            Catch ex As CryptographicException
                ' Only CryptographicException is wrapped, for example a padding error from a wrong
                ' key or altered data. Other exceptions pass through unchanged.
                Throw New CryptException("送信クライアントの処理結果を復号できませんでした。", ex)
            End Try
        End Function

        ''' <summary>
        ''' 送信クライアントの処理結果を設定する。処理結果コードはエラー情報ファイル(8桁の16進)から取り
        ''' (プロセスの終了コードは環境によって下位8ビットに切り詰められるため)、無い場合だけ終了コードを使う。
        ''' </summary>
        Private Shared Sub SetResultSendSeikyuJoho(ByVal folder As String, ByVal secretKey As Byte(), ByVal exitCode As Integer, ByVal result As ResultClass.SendResultData)
            ' The exit code is only the fallback. For example, an error file value of 00001000
            ' parses as 4096, even when the exit code was cut to its low byte, 0.
            Dim resultCode As Integer = exitCode
            Dim errorInfoPath As String = Path.Combine(folder, ConstSend.GCstrErrorFileName)
            If ExistsClientFile(errorInfoPath) Then
                ' Unlike the other result files, the error file is not passed through
                ' DecryptFromClient. Its result key must be present and hexadecimal, or the lookup
                ' or Convert throws.
                Dim errorInfo As Dictionary(Of String, String) = XmlUtil.ReadXml(errorInfoPath)
                resultCode = Convert.ToInt32(errorInfo(ConstSend.GCstrErrorInfoResult), 16)
                ' When a key is absent, TryGetValue sets the target to Nothing.
                errorInfo.TryGetValue(ConstSend.GCstrErrorInfoMessageID, result.messageId)
                errorInfo.TryGetValue(ConstSend.GCstrErrorInfoMessage, result.message)
            End If

            'ログイン結果(ユーザID、パスワード、ログイン後最終通信日時。ログインしていなければ日時は空)
            Dim loginResultPath As String = Path.Combine(folder, ConstSend.GCstrS1CLClientResultShomeiToolFileName)
            If ExistsClientFile(loginResultPath) Then
                Dim loginResult As New XmlDocument
                loginResult.Load(New MemoryStream(DecryptFromClient(secretKey, File.ReadAllBytes(loginResultPath))))
                ' These replace the starting user ID and password, so the caller gets the
                ' credentials actually used in the client.
                result.userID = loginResult.DocumentElement(ConstSend.GCstrLoginInfoUserId).InnerText
                result.password = loginResult.DocumentElement(ConstSend.GCstrLoginInfoPassword).InnerText
                result.lastConnectTime = loginResult.DocumentElement(ConstSend.GCstrLoginInfoLastConnectTime).InnerText
            End If
            ' An empty last connect time means the client did not complete login. This is decided
            ' independently of resultCode.
            result.HasLoginError = String.IsNullOrEmpty(result.lastConnectTime)

            '電子請求受付システムの処理結果：画面HTMLの到達番号、到達日時、メッセージ(サイレントモードでは画面HTMLを追加データにする)
            Dim uketsukeResultPath As String = Path.Combine(folder, ConstSend.GCstrS1CLClientResultSeikyuUketsukeEncFileName)
            If ExistsClientFile(uketsukeResultPath) Then
                Dim uketsukeResult As String = Encoding.UTF8.GetString(DecryptFromClient(secretKey, File.ReadAllBytes(uketsukeResultPath)))
                ' The HTML is embedded as Base64. When it matches, the fields below override
                ' messageId and message from the error file, and any hidden field that is absent
                ' sets its value to Nothing.
                Dim htmlMatch As Match = Regex.Match(uketsukeResult, ConstSend.GCstrRegexHtmlBase64)
                If htmlMatch.Success Then
                    Dim html As Byte() = Convert.FromBase64String(htmlMatch.Groups(ConstSend.GCstrRegexHtmlBase64Key).Value)
                    Dim htmlText As String = Encoding.UTF8.GetString(html)
                    result.arriveNo = HiddenValue(htmlText, ConstSend.GCstrRegexHtmlKeyTotatsuBango)
                    ' If parsing fails, arriveDate is left at DateTime.MinValue and the return
                    ' value is ignored.
                    DateTime.TryParseExact(HiddenValue(htmlText, ConstSend.GCstrRegexHtmlKeyTotatsuNichiji), "yyyyMMddHHmmss", Nothing, DateTimeStyles.None, result.arriveDate)
                    result.messageId = HiddenValue(htmlText, ConstSend.GCstrRegexHtmlKeyMessageID)
                    result.message = HiddenValue(htmlText, ConstSend.GCstrRegexHtmlKeyMessageNaiyou)
                    If SilentModeManager.silentModeFlag Then
                        ' The raw HTML bytes are kept only in silent mode; otherwise they are
                        ' dropped.
                        SilentModeManager.additionalData = New MemoryStream(html)
                    End If
                End If
            End If

            '処理結果：4096 到達(到達番号は処理結果ファイルの1行目)、4097 到達エラー、33～45 キャンセル、その他(-1 システムエラーを含む)はエラー
            Select Case resultCode
                Case ConstSend.GCstrS1CLClientReturnTotatsu
                    result.result = [Enum].Result.Success
                    Dim arriveNoPath As String = Path.Combine(folder, ConstSend.GCstrS1CLClientResultFileName)
                    If ExistsClientFile(arriveNoPath) Then
                        ' If the result file has content, its first line replaces the arrival
                        ' number taken from the HTML.
                        result.arriveNo = File.ReadAllLines(arriveNoPath)(0)
                    End If
                Case ConstSend.GCstrS1CLClientReturnTotatsuError
                    result.result = [Enum].Result.FormError
                ' Every code from the minimum to the maximum, both included, counts as a cancel.
                Case ConstSend.GCstrS1CLClientReturnCancelMin To ConstSend.GCstrS1CLClientReturnCancelMax
                    result.result = [Enum].Result.Cancel
                Case Else
                    result.result = [Enum].Result.Error
                    ' The fixed caption fills both messageId and message only when neither the
                    ' error file nor the HTML supplied an ID.
                    If String.IsNullOrEmpty(result.messageId) Then
                        result.messageId = ConstSend.GCstrResultIgnoranceCaption
                        result.message = ConstSend.GCstrResultIgnoranceCaption
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' 送信クライアントが出力したファイルがあるか(出力先は起動時に空で作られるため、空のファイルは無いものとする)
        ''' </summary>
        Private Shared Function ExistsClientFile(ByVal filePath As String) As Boolean
            ' A zero-length file counts as absent, the same as a missing one.
            Return FileUtil.FileExists(filePath, Path.GetFileName(filePath)) AndAlso New FileInfo(filePath).Length > 0
        End Function

        ''' <summary>
        ''' 画面HTMLの隠し項目の値(無ければNothing)
        ''' </summary>
        Private Shared Function HiddenValue(ByVal html As String, ByVal key As String) As String
            ' The key is formatted into the pattern and also used as the group name, so the
            ' template must define a named group called by the key.
            Dim hiddenMatch As Match = Regex.Match(html, String.Format(ConstSend.GCstrRegexHtmlFormat, key))
            ' Entities such as &amp; are decoded. No match gives Nothing rather than an empty
            ' string.
            Return If(hiddenMatch.Success, WebUtility.HtmlDecode(hiddenMatch.Groups(key).Value), Nothing)
        End Function

    End Class

End Namespace
