Namespace ResultClass
    ''' <summary>
    ''' Base for every API result: call outcome, message ID and message text. Subclasses add only
    ''' their own payload fields.
    ''' </summary>
    Public Class CommonResult

        ''' <summary>
        ''' API呼び出し結果.
        ''' </summary>
        Property result As New [Enum].Result

        ''' <summary>
        ''' エラーを表すメッセージID.
        ''' </summary>
        Property messageId As String = Nothing

        ''' <summary>
        ''' Stays Nothing until a non-Nothing message is assigned.
        ''' </summary>
        Private _message As String = Nothing
        ''' <summary>
        ''' メッセージ文字列.
        ''' 改行：～CRを想定して実装しています.
        ''' </summary>
        Property message As String
            Get
                ' Returns text with every ~CR marker already turned into a line break. The raw
                ' form received is not kept.
                Return _message
            End Get
            Set(value As String)
                ' Assigning Nothing is ignored, so an existing message is kept rather than
                ' cleared. Example: "A~CRB" is stored as "A", then CRLF, then "B".
                If value IsNot Nothing Then
                    ' 文字列中の～CRを改行コードに変換.
                    _message = value.Replace(CRLF, vbCrLf)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Marker used for a line break inside message text. String.Replace matches it
        ''' case-sensitively, so "~cr" is left as is.
        ''' </summary>
        Private Const CRLF As String = "~CR"

    End Class

    ''' <summary>
    ''' 複合結果クラス.
    ''' </summary>
    Public Class FukugoResult
        Inherits CommonResult
    End Class

    ''' <summary>
    ''' マニュアルダウンロードAPIの返却結果.
    ''' </summary>
    Public Class ManualDownloadResult
        Inherits CommonResult

        ''' <summary>
        ''' マニュアル情報.
        ''' </summary>
        Property manualInfo As ManualFileInfo = Nothing

    End Class

    ''' <summary>
    ''' One downloaded manual as a name, content stream and update time. updateDate stays
    ''' DateTime.MinValue when no time was set, so test for that value before showing it.
    ''' </summary>
    Public Class ManualFileInfo

        ''' <summary>
        ''' ファイル名.
        ''' </summary>
        Property fileName As String = Nothing

        ''' <summary>
        ''' ファイル.
        ''' </summary>
        Property file As IO.Stream = Nothing

        ''' <summary>
        ''' 更新日時.
        ''' </summary>
        Property updateDate As DateTime = DateTime.MinValue

    End Class

    ''' <summary>
    ''' マニュアル情報結果クラス.
    ''' </summary>
    Public Class ManualInfoResult
        Inherits CommonResult

        ''' <summary>
        ''' マニュアルリスト.
        ''' </summary>
        Property manualInfoList As List(Of ManualInfo) = Nothing

    End Class

    ''' <summary>
    ''' マニュアル情報クラス.
    ''' </summary>
    Public Class ManualInfo

        ''' <summary>
        ''' マニュアルID.
        ''' </summary>
        Property manualId As String = Nothing

        ''' <summary>
        ''' マニュアル名称.
        ''' </summary>
        Property manualName As String = Nothing

        ''' <summary>
        ''' 概要説明.
        ''' </summary>
        Property description As String = Nothing

        ''' <summary>
        ''' 更新日時.
        ''' </summary>
        Property updateDate As DateTime = DateTime.MinValue

        ''' <summary>
        ''' ファイルサイズ(バイト).
        ''' </summary>
        Property fileSize As Integer = 0

    End Class

    ''' <summary>
    ''' お知らせ情報結果クラス,
    ''' </summary>
    Public Class OshiraseInfoResult
        Inherits CommonResult

        ''' <summary>
        ''' 送信先利用者ID.
        ''' </summary>
        Property soshinSakiUserId As String = Nothing

        ''' <summary>
        ''' お知らせ情報リスト.
        ''' </summary>
        Property oshiraseInfoList As List(Of OshiraseInfo) = Nothing

    End Class

    ''' <summary>
    ''' お知らせ情報クラス.
    ''' </summary>
    Public Class OshiraseInfo

        ''' <summary>
        ''' お知らせ番号
        ''' </summary>
        Public Property oshiraseNo As String = Nothing

        ''' <summary>
        ''' タイトル
        ''' </summary>
        Public Property title As String = Nothing

        ''' <summary>
        ''' お知らせ内容
        ''' </summary>
        Public Property oshiraseNaiyo As String = Nothing

        ''' <summary>
        ''' 更新日時(表示用)
        ''' </summary>
        Public Property updateTimeForDisplay As DateTime = DateTime.MinValue

        ''' <summary>
        ''' 更新日時
        ''' </summary>
        Public Property updateTime As DateTime = DateTime.MinValue

        ''' <summary>
        ''' お知らせカテゴリコード
        ''' </summary>
        Public Property oshiraseCategoryCode As String = Nothing

        ''' <summary>
        ''' お知らせカテゴリ名称
        ''' </summary>
        Public Property oshiraseCategoryName As String = Nothing

        ''' <summary>
        ''' お知らせサブカテゴリ名称
        ''' </summary>
        Public Property oshiraseSubCategoryName As String = Nothing

        ''' <summary>
        ''' 新着情報フラグ
        ''' </summary>
        Property shinchakuJohoFlag As [Enum].ShinchakuFlag = [Enum].ShinchakuFlag.Normal

        ''' <summary>
        ''' 作業依頼フラグ
        ''' </summary>
        Property sagyoIraiFlag As Boolean = False

        ''' <summary>
        ''' 既読フラグ
        ''' </summary>
        Property kidokuFlag As Boolean = False

        ''' <summary>
        ''' 掲載期間開始日
        ''' </summary>
        Property teijiStartDate As DateTime = DateTime.MinValue

        ''' <summary>
        ''' 掲載期間終了日
        ''' </summary>
        Property teijiEndDate As DateTime = DateTime.MinValue

        ''' <summary>
        ''' 送信先事業所番号
        ''' </summary>
        Property soshinSakiJigyoshoNo As String = Nothing

        ''' <summary>
        ''' 添付ファイル情報リスト
        ''' </summary>
        Public Property tempFileInfoList As List(Of TempFileInfo) = Nothing

    End Class

    ''' <summary>
    ''' 添付ファイル情報クラス.
    ''' </summary>
    Public Class TempFileInfo

        ''' <summary>
        ''' ファイル番号
        ''' </summary>
        Public Property fileNo As Integer = 0

        ''' <summary>
        ''' ファイル名
        ''' </summary>
        Public Property fileName As String = Nothing

        ''' <summary>
        ''' ファイルサイズ
        ''' </summary>
        Public Property fileSize As Integer = 0

    End Class

    ''' <summary>
    ''' お知らせ既読登録APIから返却する結果を受け取るクラス.
    ''' </summary>
    Public Class OshiraseKidokuResult
        Inherits CommonResult
    End Class

    ''' <summary>
    ''' お知らせ添付ファイルダウンロードAPIから返却する結果を受け取るクラス.
    ''' </summary>
    Public Class OshiraseTempFileResult
        Inherits CommonResult

        ''' <summary>
        ''' 添付ファイル.
        ''' </summary>
        Property tempFile As IO.Stream = Nothing

    End Class

End Namespace
