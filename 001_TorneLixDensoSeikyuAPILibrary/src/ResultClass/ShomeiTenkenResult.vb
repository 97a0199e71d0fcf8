Namespace ResultClass
    ''' <summary>
    ''' 証明書発行/支払基金送信/証明書発行申請/国保中央会送信 点検結果取得.
    ''' </summary>
    Public Class ShomeiTenkenResult
        Inherits CommonResult

        ''' <summary>
        ''' 点検結果(点検結果ファイルのバイナリ)
        ''' </summary>
        Property tenkenKekka As IO.Stream = Nothing

        ''' <summary>
        ''' File name to save the tenkenKekka stream under. It is Nothing until set.
        ''' </summary>
        Property tenkenKekkaFileName As String = Nothing

    End Class
End Namespace
