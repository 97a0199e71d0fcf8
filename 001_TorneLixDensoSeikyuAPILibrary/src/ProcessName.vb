Option Explicit On
Option Strict On

''' <summary>
''' 処理名
''' </summary>
''' <remarks></remarks>
Friend Enum ProcessName

    ''' <summary>
    ''' 署名送信
    ''' </summary>
    <LabeledEnum("署名送信")>
    ShomeiSoushin = 1

    ''' <summary>
    ''' 署名送信取消
    ''' </summary>
    <LabeledEnum("署名送信取消")>
    ShomeiSoushinTorikeshi = 2

    ''' <summary>
    ''' 署名送信ステータス取得
    ''' </summary>
    <LabeledEnum("署名送信ステータス取得")>
    ShomeiSoushinStatusShutoku = 3

    ''' <summary>
    ''' 署名送信点検結果取得
    ''' </summary>
    <LabeledEnum("署名送信点検結果取得")>
    ShomeiSoushinTenkenKekkaShutoku = 4

    ''' <summary>
    ''' 通知文書一覧取得
    ''' </summary>
    <LabeledEnum("通知文書一覧取得")>
    TsuuchibunshoIchiranShutoku = 5

    ''' <summary>
    ''' 通知文書ファイルダウンロード
    ''' </summary>
    <LabeledEnum("通知文書ファイルダウンロード")>
    TsuuchibunshoFileDownload = 6

    ''' <summary>
    ''' お知らせ一覧取得
    ''' </summary>
    <LabeledEnum("お知らせ一覧取得")>
    OshiraseIchiranShutoku = 7

    ''' <summary>
    ''' お知らせ既読情報更新
    ''' </summary>
    <LabeledEnum("お知らせ既読情報更新")>
    OshiraseKidokuJouhouKoushin = 8

    ''' <summary>
    ''' お知らせ添付ファイルダウンロード
    ''' </summary>
    <LabeledEnum("お知らせ添付ファイルダウンロード")>
    OshiraseTempuFileDownload = 9

    ''' <summary>
    ''' 請求情報定義ファイル取得
    ''' </summary>
    <LabeledEnum("請求情報定義ファイル取得")>
    SeikyuuJouhouTeigiFileShutoku = 10

    ''' <summary>
    ''' マニュアル一覧取得
    ''' </summary>
    <LabeledEnum("マニュアル一覧取得")>
    ManualIchiranShutoku = 11

    ''' <summary>
    ''' マニュアルファイルダウンロード
    ''' </summary>
    <LabeledEnum("マニュアルファイルダウンロード")>
    ManualFileDownload = 12

    ''' <summary>
    ''' 更新ファイルダウンロード
    ''' </summary>
    <LabeledEnum("更新ファイルダウンロード")>
    KoushinFileDownload = 13

    ''' <summary>
    ''' 署名送信取消結果取得
    ''' </summary>
    <LabeledEnum("署名送信取消結果取得")>
    ShomeiSoushinTorikeshiKekkaShutoku = 14

End Enum
