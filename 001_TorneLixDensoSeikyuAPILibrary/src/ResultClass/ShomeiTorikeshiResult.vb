' Extends CommonResult with one totatsuNo string, which is Nothing until set.
Namespace ResultClass
Public Class ShomeiTorikeshiResult
    Inherits CommonResult
#Region "プロパティ"

    Public Property totatsuNo As String = Nothing

#End Region
End Class
End Namespace
