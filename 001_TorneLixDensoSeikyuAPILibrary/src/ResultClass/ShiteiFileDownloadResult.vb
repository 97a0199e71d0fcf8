' Bundles a downloaded file's name, stream and update time with the inherited call result.
Namespace ResultClass
    Friend Class ShiteiFileDownloadResult
        Inherits CommonResult

        Friend Property fileName As String = Nothing

        Friend Property file As IO.Stream = Nothing

        Friend Property updateDate As DateTime = DateTime.MinValue

    End Class
End Namespace
