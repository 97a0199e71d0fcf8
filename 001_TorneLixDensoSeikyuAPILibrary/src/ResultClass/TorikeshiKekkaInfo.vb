Namespace ResultClass
''' <summary>
''' One cancellation result; every field starts as Nothing or False, including the result stream,
''' until filled.
''' </summary>
Public Class TorikeshiKekkaInfo

#Region "プロパティ"
    ''' <summary>
    ''' 届番号
    ''' </summary>
    Public Property torikeshiTotatsuNo As String = Nothing

    ''' <summary>
    ''' 取消請求受付フラグ
    ''' </summary>
    Public Property torikeshiKekkaFlag As Boolean = False

    ''' <summary>
    ''' 取消結果情報
    ''' </summary>
    Public Property torikeshiKekka As IO.Stream = Nothing

    ''' <summary>
    ''' 取消結果情報ファイル名（拡張子あり）
    ''' </summary>
    Public Property torikeshiKekkaFileName As String = Nothing

#End Region

End Class
End Namespace
