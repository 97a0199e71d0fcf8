Imports System.IO

''' <summary>
''' Turns an exception into a log file and an error dialog, and returns the dialog's result.
''' CallOutput picks the dialog statement and passes the API version to OutputErrorLogAndDialog.
''' That method joins the message chain with GetInnerException and writes the log with OutputLog,
''' first to ConstPath.GCstrLogFile and then to the desktop. It then shows a dialog naming where the
''' log went, or a log-failure dialog if neither write worked. OutputLog joins the timestamp,
''' GetSystemInfo, GetAppInfo and the recursive GetExceptionInfo text, and wraps most sections in
''' their own Try, so a failing section is left empty while the rest is still written.
''' </summary>
Friend Class ErrorUtil
    ''' <summary>
    ''' The private constructor stops instances being made, so every member is called through the
    ''' class.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' エラーログ出力フォーマット
    ''' </summary>
    Private Const GCstrErrorLogFormat As String = "{0}" & vbCrLf & "   {1} " & vbCrLf

    ''' <summary>
    ''' 改行を表すフォーマット
    ''' </summary>
    Private Const CRLF As String = "~CR"

    ''' <summary>
    ''' エラーハンドリング処理を呼び出します。
    ''' </summary>
    Friend Shared Function CallOutput(ByVal ex As Exception) As String
        Dim strReturnValue As String = Nothing

        '例外がデータ層で投げられたものか
        If TypeOf ex Is DataAccessException Then
            ' The cast cannot fail here because the TypeOf check above already matched.
            Dim dataEx As DataAccessException = CType(ex, DataAccessException)

            'システムエラーメッセージを表示する場合
            If dataEx.addSystemErrorMessage = True Then
                ' Only a DataAccessException with addSystemErrorMessage set to True puts its own
                ' Message in the dialog; every other case keeps the default statement of
                ' OutputErrorLogAndDialog.
                strReturnValue = OutputErrorLogAndDialog(VersionUtil.GetDSVersion(), ex, dataEx.Message)

            Else
                strReturnValue = OutputErrorLogAndDialog(VersionUtil.GetDSVersion(), ex)
            End If
        Else
            strReturnValue = OutputErrorLogAndDialog(VersionUtil.GetDSVersion(), ex)
        End If
        ' Whatever MessageDialog.ShowErrorMessage returned is passed back unchanged.
        Return strReturnValue
    End Function

    ''' <summary>
    ''' エラーログ出力とエラ―ダイアログの表示を行う
    ''' </summary>
    ''' <param name="e">例外クラス</param>
    ''' <param name="astrDialogEx">ダイアログ表示用例外ステートメント</param>
    ''' <param name="astrLogEx">ログ出力用補足ステートメント</param>
    ''' <returns>表示したMessageBox結果</returns>
    Friend Shared Function OutputErrorLogAndDialog(ByVal astrApiVersion As String, ByVal e As Exception, Optional ByVal astrDialogEx As String = "特定できないエラーです。", Optional ByVal astrLogEx As String = "") As String
        Dim strReturnValue As String = Nothing
        ' The same supplementary text is passed as the third argument of all three
        ' ShowErrorMessage calls.
        Dim strErrorLogMessage As String = "システムを再起動しても"

        Dim strExceptionMessage As String = String.Empty

        '例外メッセージ取得
        Try
            ' Gathering the message sits in its own Try, so a failure here leaves the message
            ' empty or partial but does not stop the log from being written.
            strExceptionMessage = e.Message
            If e.InnerException IsNot Nothing Then
                '内部例外が存在する


                '補足メッセージを追加
                strExceptionMessage = GetInnerException(e, strExceptionMessage)


            End If
        Catch ex As Exception
            'エラーが起きた場合は何もしない
        End Try

        ' The Throw in the desktop branch is what sends a double write failure into the Catch
        ' below, because OutputLog reports failure by returning False rather than by throwing.
        Try
            If OutputLog(ConstPath.GCstrLogFile, astrApiVersion, e, astrLogEx) Then
                '標準のログ出力場所にログを出力できた場合

                'ログ出力場所の文字列を作成
                Dim strOutputLocation As String = ConstPath.GCstrLogFile
                Try
                    ' The full path is only used for display; if resolving it fails, the
                    ' configured path is shown as it stands.
                    strOutputLocation = Path.GetFullPath(ConstPath.GCstrLogFile)

                Catch ex As Exception

                End Try


                'エラーのメッセージボックスを表示
                Dim strDialogMessage As String = LabeledEnumAttribute.GetLabel(MessageID.S1DSM0002E)
                ' The label is formatted with the log location as {0} and the joined exception
                ' messages as {1}.
                strDialogMessage = String.Format(strDialogMessage, strOutputLocation, strExceptionMessage)
                strReturnValue = MessageDialog.ShowErrorMessage(MessageID.S1DSM0001E, astrDialogEx, strErrorLogMessage, strDialogMessage)
            Else
                '基底ディレクトリにログ出力ができない場合


                'デスクトップのパスを取得します。
                Dim strDesktoppath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), ConstPath.GCstrLogFileName)

                '代わりにデスクトップにログ出力を試みます。
                If OutputLog(strDesktoppath, astrApiVersion, e, astrLogEx) Then
                    ' This repeats the success dialog of the primary branch, but with the desktop
                    ' path as {0}.
                    Dim strDialogMessage As String = LabeledEnumAttribute.GetLabel(MessageID.S1DSM0002E)
                    strDialogMessage = String.Format(strDialogMessage, strDesktoppath, strExceptionMessage)

                    strReturnValue = MessageDialog.ShowErrorMessage(MessageID.S1DSM0001E, astrDialogEx, strErrorLogMessage, strDialogMessage)
                Else
                    'デスクトップにもログが出力できない場合は例外を発生させます。
                    Throw New Exception()
                End If
            End If

        Catch ex As Exception
            'S1DSM0003	ログ出力でエラーが起きました。ログを書き込む場所のディスク破損か、書き込み権限がありません。

            'エラーのメッセージボックスを表示
            Dim strDialogMessage As String = LabeledEnumAttribute.GetLabel(MessageID.S1DSM0003E)
            ' The log-failure label gets only the message chain, as {0}, because no log location
            ' exists.
            strDialogMessage = String.Format(strDialogMessage, strExceptionMessage)
            strReturnValue = MessageDialog.ShowErrorMessage(MessageID.S1DSM0001E, astrDialogEx, strErrorLogMessage, strDialogMessage)
        End Try
        Return strReturnValue
    End Function

    ''' <summary>
    ''' ログファイルの出力を行う
    ''' </summary>
    ''' <returns>ログファイル出力成否</returns>
    ''' <remarks>補足情報を追加する場合はenvironmentInfoに追加する。GCstrErrorLogFormatにフォーマット追加が必要。</remarks>
    Friend Shared Function OutputLog(ByVal astrOutputPath As String, ByVal astrApiVersion As String, ByVal e As Exception, Optional ByVal astrLogEx As String = "") As Boolean
        ' Each section comes from GCstrErrorLogFormat; for example, a label "X" with value "v"
        ' gives the label line followed by the indented line "   v " and a CRLF.
        Dim strExceptionInfo As String = String.Empty
        Dim blnReturnValue As Boolean = False

        Dim environmentInfo As String = String.Empty

        Try
            'エラー発生日時
            environmentInfo = String.Format(GCstrErrorLogFormat, "エラー発生日時", Date.Now.ToString("yyyy年MM月dd日HH時mm分ss秒"))

        Catch ex As Exception
            'エラーが起きた場合は何もしない
        End Try

        Dim exceptionInfo As String = String.Empty

        'エラー原因関連情報
        Try
            ' The call starts from an empty string and builds the outer exception first, then its
            ' inner ones.
            exceptionInfo = GetExceptionInfo(e, exceptionInfo)

        Catch ex As Exception
            'エラーが起きた場合は何もしない
        End Try

        ' WriteAllText is called with append set to False, so each call replaces the previous log
        ' at that path. blnReturnValue becomes True only if the write returns without throwing.
        Try
            'エラー内容を作成
            strExceptionInfo = environmentInfo + GetSystemInfo() + GetAppInfo(astrApiVersion) + exceptionInfo + astrLogEx
            'エラーログの書き込み
            My.Computer.FileSystem.WriteAllText(astrOutputPath, strExceptionInfo, False, System.Text.Encoding.GetEncoding("SHIFT-JIS"))
            blnReturnValue = True

        Catch ex As Exception
            'エラーが起きた場合は何もしない
        End Try

        Return blnReturnValue
    End Function

    ''' <summary>
    ''' 例外が発生した場合の発生状況をなるべく詳しく記録し、取得する。
    ''' </summary>
    ''' <param name="e">例外クラス</param>
    ''' <param name="strExceptionInfo">現在の例外情報</param>
    ''' <returns>補足された発生状況の情報</returns>
    Private Shared Function GetExceptionInfo(ByVal e As Exception, ByVal strExceptionInfo As String) As String
        ' Each level adds its type name, its message and its stack trace, then recurses. For A
        ' wrapping B, the text reads A's three sections followed by B's.
        Dim strSource As String = String.Empty
        Dim strMessage As String = String.Empty
        Dim strStackTrace As String = String.Empty

        'オリジナルの例外を追加
        Try
            strSource = String.Format(GCstrErrorLogFormat, "Exception名", e.GetType().ToString())
        Catch ex As Exception

        End Try

        ' Only the log copy of the message has "~CR" replaced with a line break; the dialog
        ' message is built separately and keeps the marker.
        Try
            '例外メッセージ中の「~CR」を改行に置換
            strMessage = String.Format(GCstrErrorLogFormat, "Exceptionメッセージ", e.Message).Replace(CRLF, vbCrLf)

        Catch ex As Exception

        End Try

        Try
            ' String.Format writes a Nothing StackTrace as empty, so an exception that was never
            ' thrown still gets its label line.
            strStackTrace = String.Format(GCstrErrorLogFormat, "Exceptionスタックトレース", e.StackTrace)

        Catch ex As Exception

        End Try

        strExceptionInfo = strExceptionInfo + strSource + strMessage + strStackTrace

        ' Recursion stops at the first exception with no InnerException, so the depth equals the
        ' length of the chain.
        If e.InnerException IsNot Nothing Then
            '内部例外が存在する

            '補足情報を追加
            strExceptionInfo = GetExceptionInfo(e.InnerException, strExceptionInfo)

        End If
        Return strExceptionInfo
    End Function

    ''' <summary>
    ''' システム情報の書き込む内容を取得する。
    ''' </summary>
    ''' <returns>書き込む内容</returns>
    Private Shared Function GetSystemInfo() As String
        Dim strOSVersion As String = String.Empty
        Dim strFrameWorkVersion As String = String.Empty

        'OSバージョン
        Try
            ' OS name, OS version and service pack are joined with single spaces in one value.
            strOSVersion = String.Format(GCstrErrorLogFormat, "OSバージョン", My.Computer.Info.OSFullName & " " & My.Computer.Info.OSVersion & " " & Environment.OSVersion.ServicePack)

        Catch ex As Exception
            'エラーが起きた場合は何もしない
        End Try

        'Frameworkバージョン
        Try
            ' Environment.Version gives the version of the running runtime.
            strFrameWorkVersion = String.Format(GCstrErrorLogFormat, "Frameworkバージョン", Environment.Version.ToString)

        Catch ex As Exception
            'エラーが起きた場合は何もしない
        End Try

        Return strOSVersion + strFrameWorkVersion
    End Function

    ''' <summary>
    ''' アプリケーション情報の書き込む内容を取得する。
    ''' </summary>
    ''' <returns>書き込む内容</returns>
    Private Shared Function GetAppInfo(ByVal astrApiVersion As String) As String
        Dim strAppVersion As String = String.Empty
        Dim strAppPath As String = String.Empty

        'アプリケーションバージョン
        Try
            ' The version text is used exactly as the caller supplied it.
            strAppVersion = String.Format(GCstrErrorLogFormat, "APIバージョン", astrApiVersion)

        Catch ex As Exception
            'エラーが起きた場合は何もしない
        End Try

        Try
            strAppPath = String.Format(GCstrErrorLogFormat, "実行フォルダパス", My.Application.Info.DirectoryPath)

        Catch ex As Exception
            'エラーが起きた場合は何もしない
        End Try
        Return strAppVersion + strAppPath
    End Function

    ''' <summary>
    ''' The caller must make sure e.InnerException is not Nothing. Each inner message is added on a
    ''' new line, so A("a") wrapping B("b") wrapping C("c") yields "a", "b" and "c" on three lines.
    ''' </summary>
    Private Shared Function GetInnerException(ByVal e As Exception, ByVal strExceptionMessage As String) As String
        strExceptionMessage = strExceptionMessage & vbCrLf & e.InnerException.Message
        If e.InnerException.InnerException IsNot Nothing Then
            '内部例外の内部例外があるか確認
            strExceptionMessage = GetInnerException(e.InnerException, strExceptionMessage)
        End If
        Return strExceptionMessage
    End Function

End Class
