' Extends CommonResult with one stream property, file, which is Nothing until set.
Namespace ResultClass
Public Class UpdateFileResult
    Inherits CommonResult
#Region "プロパティ"

    Public Property file As IO.Stream = Nothing

#End Region
End Class
End Namespace
