Namespace ResultClass
    ''' <summary>
    ''' 証明書取消結果情報.
    ''' </summary>
    Public Class ShomeiTorikeshiKekkaResult
        Inherits CommonResult

        ''' <summary>
        ''' 取消結果情報
        ''' </summary>
        Property torikeshiKekkaInfoList As List(Of TorikeshiKekkaInfo) = Nothing

    End Class

End Namespace
