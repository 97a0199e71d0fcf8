''' <summary>
''' Proxy credential dialog. The caller sets the server URL, which is shown in the title followed by
''' " に接続", and may set UserId before showing it. Load copies UserId into the text box, and OK
''' copies the typed ID and password back into the properties.
''' </summary>
Friend Class ProxyForm

#Region "Properties"

    ''' <summary>
    ''' プロキシーサーバーURL
    ''' </summary>
    Friend WriteOnly Property ProxyServerUrl As String
        Set(value As String)
            Me.Text = value & " に接続"
        End Set
    End Property

    ''' <summary>
    ''' ID
    ''' </summary>
    Friend Property UserId As String

    ''' <summary>
    ''' パスワード
    ''' </summary>
    Friend Property Password As String

#End Region


    Friend Sub New()

        ' Both start as Nothing, so after Cancel they stay Nothing unless the caller set them.
        UserId = Nothing
        Password = Nothing

        ' この呼び出しは、デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' OKボタンクリックイベント
    ''' </summary>
    Private Sub cmdLogin_Click(sender As Object, e As EventArgs) Handles cmdLogin.Click

        ' The boxes are disabled before the result is set, and the values are still copied within
        ' this same handler.
        InputEnable(False)

        ' OK処理を行う
        DialogResult = Windows.Forms.DialogResult.OK

        Me.UserId = txtUserId.Text
        Me.Password = txtPassword.Text

    End Sub

    ''' <summary>
    ''' キャンセルボタンクリックイベント
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        InputEnable(False)

        ' キャンセル処理を行う！
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' 入力可否設定
    ''' </summary>
    ''' <param name="enabled">可否</param>
    Private Sub InputEnable(ByVal enabled As Boolean)

        txtUserId.Enabled = enabled
        txtPassword.Enabled = enabled
    End Sub

    Private Sub ProxyForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only the ID is prefilled, and the password box keeps its current contents.
        txtUserId.Text = Me.UserId
    End Sub

End Class
