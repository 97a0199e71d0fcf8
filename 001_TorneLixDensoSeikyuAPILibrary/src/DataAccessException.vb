''' <summary>
''' データアクセス例外クラス
''' </summary>
''' <remarks>
''' </remarks>
Friend Class DataAccessException
    Inherits Exception

#Region "プロパティ"

    ''' <summary>
    ''' エラーコードにユーザー読み込み不能を設定する場合
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Property addSystemErrorMessage As Boolean = False

    ''' <summary>
    ''' 例外の発生したファイルパス
    ''' </summary>
    Friend Property filePath As String = String.Empty

    ''' <summary>
    ''' ファイルをエラー時に消す場合はTrue
    ''' </summary>
    Friend Property deleteFile As Boolean

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタデータアクセス例外
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' コンストラクタデータアクセス例外
    ''' </summary>
    ''' <param name="msg">メッセージ</param>
    ''' <remarks></remarks>
    Friend Sub New(msg As String)
        MyBase.New(msg)
    End Sub

    ''' <summary>
    ''' コンストラクタデータアクセス例外
    ''' </summary>
    ''' <param name="msg">メッセージ</param>
    ''' <param name="addSystemErrorMessage">システムエラーコード設定有無</param>
    ''' <remarks></remarks>
    Friend Sub New(msg As String, addSystemErrorMessage As Boolean)
        ' These two overloads are the only ones that set addSystemErrorMessage; the others
        ' leave it False. No constructor sets filePath or deleteFile, which keep their
        ' defaults (empty string, False) unless assigned afterwards.
        MyBase.New(msg)
        ' Me. is required because the parameter shadows the property of the same name; without
        ' it the flag would stay False.
        Me.addSystemErrorMessage = addSystemErrorMessage
    End Sub

    ''' <summary>
    ''' コンストラクタデータアクセス例外
    ''' </summary>
    ''' <param name="msg">メッセージ</param>
    ''' <param name="innerException">発生元例外</param>
    ''' <remarks></remarks>
    Friend Sub New(msg As String, innerException As Exception)
        MyBase.New(msg, innerException)
    End Sub

    ''' <summary>
    ''' コンストラクタデータアクセス例外
    ''' </summary>
    ''' <param name="msg">メッセージ</param>
    ''' <param name="innerException">発生元例外</param>
    ''' <param name="addSystemErrorMessage">システムエラーコード設定有無</param>
    ''' <remarks></remarks>
    Friend Sub New(msg As String, innerException As Exception, addSystemErrorMessage As Boolean)
        MyBase.New(msg, innerException)
        ' Same shadowing as above: Me. selects the property, not the parameter.
        Me.addSystemErrorMessage = addSystemErrorMessage
    End Sub

#End Region

End Class
