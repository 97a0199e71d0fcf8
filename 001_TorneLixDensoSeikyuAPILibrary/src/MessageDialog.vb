' Builds message text and shows it in Windows Forms message boxes, but shows nothing when the
' silent-mode flag is set. Two private helpers read the last character of a code string to pick
' the icon and the buttons: W gives a warning with Yes/No, E or S an error with OK, and anything
' else OK with no icon. Message text may carry the marker ~CR, which is turned into a real line
' break.
Imports System.Windows.Forms

Friend Class MessageDialog

	Private Const DialogueTitle As String = "電子請求受付システム"
	Private Const CRLF As String = "~CR"      'アプリケーションは改行コードに"~CR"という文字列を入れている
	Private Const MESSAGE_BOX_ICON_W As String = "W"
	Private Const MESSAGE_BOX_ICON_E As String = "E"
	Private Const MESSAGE_BOX_ICON_S As String = "S"
	Private Const MESSAGE_BOX_TEXT As String = "URL {0}" & vbCrLf & vbCrLf & "コード：{1}" & vbCrLf & vbCrLf & "{2}"


	''' <summary>
	''' Private so the class cannot be created; all its members are Shared.
	''' </summary>
	Private Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' メッセージダイアログを表示します(仕様書分類コード付き)。
	''' </summary>
	''' <param name="errorCode">仕様分類コードを含めたエラーコード文字列</param>
	''' <param name="errorMessage">エラーメッセージ</param>
	''' <returns>ダイアログの戻り値</returns>
	''' <remarks>エラーコードの末尾一文字が次のケースの場合、角の形状が変わります。
	''' W = 警告(三角)、E = エラー(八角)、S = セキュリティーエラー(八角)、
	''' それ以外 = 情報(ノーマル)</remarks>
	Friend Shared Function ShowMessageDialog(ByVal errorCode As String, ByVal errorMessage As String) As DialogResult
		' Stays None when silent mode suppresses the box, so callers then get DialogResult.None.
		Dim DialogResult As DialogResult = DialogResult.None

		If SilentModeManager.silentModeFlag = False Then
			' ~CR is replaced after formatting, so markers inside errorMessage become line breaks
			' too. The code string picks the style: for example "A100W" shows a warning icon with
			' Yes/No buttons.
			DialogResult = MessageBox.Show(String.Format(MESSAGE_BOX_TEXT, ConstNetwork.URL, errorCode, errorMessage).Replace(CRLF, vbCrLf), DialogueTitle, GetMessageButton(errorCode), GetMessageIcon(errorCode))
		End If

		Return DialogResult
	End Function

	''' <summary>
	''' 指定のメッセージダイアログを表示（有無を言わせる）
	''' サイレントモードONの場合は表示せずにメッセージを返します。
	''' </summary>
	''' <param name="errorCode">エラーコード</param>
	''' <param name="astrValueArray">メッセージの置換値、該当Fieldの先頭から設定します</param>
	Friend Overloads Shared Function ShowErrorMessage(ByVal errorCode As MessageID, ByVal ParamArray astrValueArray() As String) As String
		Dim strMessage As String
		'メッセージ文字列取得
		strMessage = LabeledEnumAttribute.GetLabel(errorCode)
		'文字列の置換を行う
		strMessage = String.Format(strMessage, astrValueArray)
		' The label is formatted first and then ~CR is replaced, so markers in the substituted
		' values also become line breaks. GetErrorMessage does the reverse order.
		strMessage = strMessage.Replace(CRLF, vbCrLf)
		'このメソッドの中に入れると、テスト時はサイレントモードに対応。
		If SilentModeManager.silentModeFlag Then Return strMessage
		'メッセージボックス表示
		Dim buttons As MessageBoxButtons = GetMessageButton(errorCode.ToString)
		Dim icon As MessageBoxIcon = GetMessageIcon(errorCode.ToString)
		Dim result As DialogResult = MessageBox.Show(strMessage, "注意", buttons, icon)
		Return strMessage
	End Function

	''' <summary>指定のメッセージを戻す（参照権限がClass外にないと使えない）</summary>
	''' <param name="errorCode">エラーコード</param>
	''' <param name="value">メッセージの置換値、該当Fieldの先頭から設定します</param>
	''' <returns>成功したらメッセージを返す</returns>
	Friend Overloads Shared Function GetErrorMessage(ByVal errorCode As MessageID, ByVal ParamArray value() As String) As String
		' ~CR is replaced before formatting, so ~CR inside the values stays as literal text.
		Return String.Format(LabeledEnumAttribute.GetLabel(errorCode).Replace(CRLF, vbCrLf), value)
	End Function

	''' <summary>
	''' コードの末尾１文字に合わせたアイコンを取得
	''' </summary>
	''' <param name="code">エラーコード</param>
	''' <returns>アイコン</returns>
	Private Shared Function GetMessageIcon(ByVal code As String) As MessageBoxIcon
		Dim messageBoxIcon As MessageBoxIcon
		' Only the final character counts. An empty code has no last character and falls to Case
		' Else.
		Select Case Right(code, 1)    '末尾から１バイト
			Case Is = MESSAGE_BOX_ICON_W  '警告アイコン
				messageBoxIcon = MessageBoxIcon.Exclamation
			Case Is = MESSAGE_BOX_ICON_E,  'エラーアイコン
				MESSAGE_BOX_ICON_S  'エラーアイコン
				messageBoxIcon = MessageBoxIcon.Error
			Case Else  '通常アイコン
				messageBoxIcon = MessageBoxIcon.None
		End Select
		Return messageBoxIcon
	End Function

	''' <summary>
	''' コードの末尾１文字に合わせたボタンを取得
	''' </summary>
	''' <param name="code">エラーコード</param>
	''' <returns>ボタン</returns>
	Private Shared Function GetMessageButton(ByVal code As String) As MessageBoxButtons
		Dim messageBoxButton As MessageBoxButtons
		' Must stay in step with GetMessageIcon: only a W suffix gets Yes/No, and every other code
		' gets OK.
		Select Case Right(code, 1)    '末尾から１バイト
			Case Is = MESSAGE_BOX_ICON_W  '警告アイコン
				messageBoxButton = MessageBoxButtons.YesNo
			Case Is = MESSAGE_BOX_ICON_E,  'エラーアイコン
				MESSAGE_BOX_ICON_S  'エラーアイコン
				messageBoxButton = MessageBoxButtons.OK
			Case Else  '通常アイコン
				messageBoxButton = MessageBoxButtons.OK
		End Select
		Return messageBoxButton
	End Function
End Class
