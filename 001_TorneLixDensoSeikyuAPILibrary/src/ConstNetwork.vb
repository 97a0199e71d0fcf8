''' <summary>
''' 通信関連の定数
''' </summary>
Friend Class ConstNetwork

    ''' <summary>
    ''' 電子請求受付システムのURL。ライブラリの設定ServerURLから取り、ホストプログラムの構成ファイルで変更できる。
    ''' </summary>
    Friend Shared ReadOnly URL As String = My.Settings.ServerURL

    ''' <summary>
    ''' セッションの有効期間(ミリ秒)
    ''' </summary>
    Friend Const GCintSessionTimeOutValue As Long = 30 * 60 * 1000

End Class
