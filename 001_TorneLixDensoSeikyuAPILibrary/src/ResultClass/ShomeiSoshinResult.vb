Namespace ResultClass
    ''' <summary>
    ''' 証明書送信情報.
    ''' </summary>
    Public Class ShomeiSoshinResult
        Inherits CommonResult

        ''' <summary>
        ''' 到達番号.
        ''' </summary>
        Property totatsuNo As String = Nothing

        ''' <summary>
        ''' 到達日時.
        ''' </summary>
        Property totatsuNichiji As DateTime = DateTime.MinValue

        ''' <summary>
        ''' 請求チェックエラー時、エラー情報.
        ''' </summary>
        Property seikyuCheckErrorInfo As SeikyuCheckErrorInfo = Nothing

    End Class

    ''' <summary>
    ''' Where a claim check failed: the file path plus row and column. rowNo and columnNo stay 0
    ''' when no position was set. SeikyuuJouhouCheckResult uses the same type.
    ''' </summary>
    Public Class SeikyuCheckErrorInfo
        ''' <summary>
        ''' チェックエラーのファイル名パス.
        ''' </summary>
        Property filePath As String = Nothing

        ''' <summary>
        ''' チェックエラーの行数.
        ''' </summary>
        Property rowNo As Integer = 0

        ''' <summary>
        ''' チェックエラーの列数.
        ''' </summary>
        Property columnNo As Integer = 0

    End Class

End Namespace
