' Extends CommonResult with a file stream and its file name, both Nothing until set.
Namespace ResultClass
Public Class TsuchiBunshoFileResult
    Inherits CommonResult
#Region "プロパティ"

    Public Property tsuchiBunshoFile As IO.Stream = Nothing

    Public Property tsuchiBunshoFileName As String = Nothing

#End Region
End Class
End Namespace
