' Extends CommonResult with a TsuchiBunshoInfo list, which is Nothing rather than empty until set.
Namespace ResultClass
Public Class TsuchiBunshoListResult
    Inherits CommonResult
#Region "プロパティ"

    Public Property tsuchiBunshoInfoList As List(Of TsuchiBunshoInfo) = Nothing

#End Region
End Class
End Namespace
