' Sends the signature data files listed in a waiting grid through SendShomeiLogic.SendShomeiJoho,
' one row at a time. The office number and login ID come from form labels, and the prefecture
' number is cut from the login ID. Each row's file must exist before it is sent, and the returned
' result code decides whether to continue. The first missing file, error or cancel ends the loop
' with False; only a fully successful pass clears the grid and returns True.
Imports System.IO

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "フィールド定義"

    ''' <summary>
    ''' Shared, so one value is seen by every frmMain instance and by code with no form reference.
    ''' </summary>
    Public Shared DIRECTORY_PATH As String

#End Region

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so handlers can attach through Handles clauses; the first two are button
    ''' columns, the third a checkbox column, the rest text.
    ''' </summary>
    Friend WithEvents cancel_result As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents examine_result As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents shutoku_taisho As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents tsuchi_bunsho_no As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tsuchi_bunsho_name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents shori_taisho_nengetsu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents data_type As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents jyuryo_kakunin_status_code As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents jyuryo_kakunin_status_name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents shokuin_hakkou_nichiji As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents jyuryou_kakunin_nichiji As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' InitializeComponent must run first so the labels, status strip and grid read while sending
    ''' exist.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub


#Region "送信関連処理"
#Region "送信 - 署名送信処理"
    ''' <summary>
    ''' The login ID must have at least four characters, because its third and fourth become the
    ''' prefecture number and Substring throws otherwise.
    ''' </summary>
    Private Function API_SendShomeiJoho() As Boolean
        MyLogger.Info("[API_SendShomeiJoho] START")
        '事業所番号
        Dim jigyo_Bango As String = lblJigyoshoBango.Text
        '請求先都道府県番号
        '請求先都道府県番号には、それぞれの都道府県の2桁の番号が入る
        Dim PrefectureNo As String = lblLoginID.Text.Substring(2, 2)
        'ユーザーID
        Dim userId As String = lblLoginID.Text
        'ユーザID編集不可フラグ
        Dim userIdDisableFlag As Boolean = True
        '送信処理可否
        Dim IsShomeiSoushinShoriKahi As Boolean = False
        Dim message As String = String.Empty


            '送信待ちの署名一覧の1行ずつ
            For Each dr As DataGridViewRow In dgvSendWaitList.Rows
                ' The new-row placeholder holds no values, so reading its cells would fail.
                If dr.IsNewRow Then
                    Continue For
                End If

                '制限APIに渡す塊のフォルダ名を取得する

                Dim folderName As String = dr.Cells("folder_name").Value.ToString()

                '制限APIに渡す塊がある年月のフォルダの場所取得
                Dim fileName As String = dr.Cells("file_name").Value.ToString()
                '制限APIに渡す塊名
                Dim uploadDataTotalPath As String = Path.Combine(folderName, fileName)

                ' A missing file ends the whole batch with only a log entry and status-bar text,
                ' no dialog, and the grid keeps every row.
                If File.Exists(uploadDataTotalPath) Then

                Else
                    'ファイルが存在しない場合、処理続行不可
                    message = "「" & uploadDataTotalPath & "」が存在しません。"
                    MyLogger.Info(message)
                    ToolStripStatusLabel1.Text = message
                    Return False
                End If

                '送信データが存在し、ファイルのPathを取得できた場合処理続行

                '請求書送信用データのファイルパス（絶対パス）
                Dim filePath As String = uploadDataTotalPath
                MyLogger.Info("[送信ファイルパス] : " & filePath)
                MyLogger.Info(String.Format("事業所番号:{0},請求先都道府県番号:{1},userId:{2}", jigyo_Bango, PrefectureNo, userId))

                'サイレントモードが解除されているかチェックする（送信処理前確認）
                Dim IsEnableSilent As Boolean = applySilentMode()

                '送信処理を実行する
                '結果を格納する
                Dim result As New TorneLix.DensoSeikyuAPILibrary.ResultClass.ShomeiSoshinResult
                MyLogger.Info("[送信：SendShomeiLogic.SendShomeiJohoを呼び出します] ")
                ' The same office number, prefecture number and user ID go with every file, and
                ' the user ID is always passed as not editable.
                result = TorneLix.DensoSeikyuAPILibrary.LogicClass.SendShomeiLogic.SendShomeiJoho(jigyo_Bango, _
                                                                                                       PrefectureNo, _
                                                                                                       filePath, _
                                                                                                       userId, _
                                                                                                       userIdDisableFlag)


                '戻された結果を記録する
                MyLogger.Info("[送信：SendShomeiLogic.SendShomeiJohoの呼び出し終了] ")
                '結果のresultがエラーかキャンセルの場合、処理失敗とする
                If result.result = TorneLix.DensoSeikyuAPILibrary.Enum.Result.ERROR OrElse _
                    result.result = TorneLix.DensoSeikyuAPILibrary.Enum.Result.CANCEL Then
                    ' ERROR and CANCEL both count as failure; any other result lets the loop go on
                    ' to the next row.
                    MyLogger.Info("[送信：処理結果がエラーかキャンセルの場合に該当します] ")

                    ' When check error details exist, the dialog adds the file path, row and
                    ' column the library reported.
                    If Not result.seikyuCheckErrorInfo Is Nothing Then
                        MyLogger.Info("[送信：処理結果の請求情報リストのNothing判定に該当します] ")
                        message = "処理結果：" & result.result.ToString() & vbCrLf & "メッセージID：" & result.messageId & vbCrLf & "メッセージ：" & result.message & vbCrLf & "--------------------------------------------" & vbCrLf & "ファイルパス：" & result.seikyuCheckErrorInfo.filePath & vbCrLf & "行番号：" & result.seikyuCheckErrorInfo.rowNo.ToString() & vbCrLf & "列番号：" & result.seikyuCheckErrorInfo.columnNo.ToString() & vbCrLf

                        MyLogger.Info("署名送信処理失敗 Nothing判定] " & message)

                        MessageBox.Show(message)

                        Return False
                    Else
                        MyLogger.Info("[送信：処理結果を表示します。")
                        message = "処理結果：" & result.result.ToString() & vbCrLf & "メッセージID：" & result.messageId & vbCrLf & "メッセージ：" & result.message & vbCrLf

                        MyLogger.Info("署名送信処理失敗 Error判定] " & message)
                        ' Without details, a dialog appears only if the library returned a
                        ' message, yet False is returned either way.
                        If Not result.message Is Nothing Then
                            MessageBox.Show(message)
                        End If
                        Return False

                    End If


                End If

                'サイレントモードの設定が解除されていた場合、解除前のサイレントモードの状態に戻す処理を開始
                MyLogger.Info("[署名送信処理成功]")
                ' getSilentAdditionalData runs only when applySilentMode returned True, and only
                ' after this row was sent successfully.
                If IsEnableSilent Then
                    getSilentAdditionalData()
                End If


            Next

            '送信待ちの署名一覧からフォルダ名、ファイル名を削除
            dgvSendWaitList.Rows.Clear()
            ' Reached only after every row passed; an empty grid also ends here and returns True.
            IsShomeiSoushinShoriKahi = True

            MyLogger.Info("[API_SendShomeiJoho] END")
            '戻り値は全件の送信を終えたことを表すTrue
            Return IsShomeiSoushinShoriKahi
    End Function
#End Region


#End Region

End Class
