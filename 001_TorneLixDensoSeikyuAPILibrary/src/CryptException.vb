''' <summary>
''' 暗号化例外クラス
''' </summary>
''' <remarks></remarks>
Friend Class CryptException
    Inherits Exception

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ暗号化例外
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New()
        ' Raised for encryption failures. Each constructor only forwards to Exception, so the
        ' message and inner exception behave exactly as the base class defines them.
        MyBase.New()
    End Sub

    ''' <summary>
    ''' コンストラクタ暗号化例外
    ''' </summary>
    ''' <param name="msg">メッセージ</param>
    ''' <remarks></remarks>
    Friend Sub New(msg As String)
        MyBase.New(msg)
    End Sub

    ''' <summary>
    ''' コンストラクタ暗号化例外
    ''' </summary>
    ''' <param name="msg">メッセージ</param>
    ''' <param name="innerException">発生元例外</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal msg As String, innerException As Exception)
        MyBase.New(msg, innerException)
    End Sub

#End Region

End Class
