''' <summary>
''' 関数引数定数
''' </summary>
''' <remarks>
''' </remarks>
Friend Class ConstArgument

#Region "Function list"

    ''' <summary>
    ''' お知らせ番号リスト
    ''' </summary>
    Friend Const GCstrOshiraseNoList As String = "お知らせ番号リスト"

    ''' <summary>
    ''' お知らせ番号
    ''' </summary>
    Friend Const GCstrOshiraseNo As String = "お知らせ番号"

    ''' <summary>
    ''' ユーザID
    ''' </summary>
    Friend Const GCstrUserId As String = "ユーザID"

    ''' <summary>
    ''' ユーザID編集不可フラグ
    ''' </summary>
    Friend Const GCstrUserIdDisableFlag As String = "ユーザID編集不可フラグ"

    ''' <summary>
    ''' 事業所番号
    ''' </summary>
    Friend Const GCstrJigyoshoNo As String = "事業所番号"

    ''' <summary>
    ''' 請求先都道府県番号
    ''' </summary>
    Friend Const GCstrTodofukenNo As String = "請求先都道府県番号"

    ''' <summary>
    ''' 添付ファイル番号
    ''' </summary>
    Friend Const GCstrTempFileNo As String = "添付ファイル番号"

    ''' <summary>
    ''' マニュアルID
    ''' </summary>
    Friend Const GCstrManualId As String = "マニュアルID"

    ''' <summary>
    ''' ファイル名
    ''' </summary>
    Friend Const GCstrFileName As String = "ファイル名"

    ''' <summary>
    ''' 送信ファイルパスリスト
    ''' </summary>
    Friend Const GCstrSoshinFilePathList As String = "送信ファイルパスリスト"

    ''' <summary>
    ''' ファイルパス
    ''' </summary>
    Friend Const GCstrFilePath As String = "ファイルパス"

    ''' <summary>
    ''' バージョン番号
    ''' </summary>
    Friend Const GCstrVersion As String = "バージョン番号"

    ''' <summary>
    ''' 到達番号リスト
    ''' </summary>
    Friend Const GCstrTotatsuNoList As String = "到達番号リスト"

    ''' <summary>
    ''' 到達番号
    ''' </summary>
    Friend Const GCstrTotatsuNo As String = "到達番号"

    ''' <summary>
    ''' 取消到達番号
    ''' </summary>
    Friend Const GCstrTorikeshiTotatsuNo As String = "取消到達番号"

    ''' <summary>
    ''' 処理対象年月
    ''' </summary>
    Friend Const GCstrShoriTaishoNengetsu As String = "処理対象年月"

    ''' <summary>
    ''' 通知文書番号リスト
    ''' </summary>
    Friend Const GCstrTsuchiBunshoNoList As String = "通知文書番号リスト"

    ''' <summary>
    ''' 通知文書番号
    ''' </summary>
    Friend Const GCstrTsuchiBunshoNo As String = "通知文書番号"

    ''' <summary>
    ''' 復号対象ファイル
    ''' </summary>
    Friend Const GCstrFukugoFile As String = "復号対象ファイル"

    ''' <summary>
    ''' 復号先一時ディレクトリパス
    ''' </summary>
    Friend Const GCstrFukugoTempDirectoryPath As String = "復号先一時ディレクトリパス"

    ''' <summary>
    ''' パスワード
    ''' </summary>
    Friend Const GCstrPassword As String = "パスワード"

#End Region

End Class
