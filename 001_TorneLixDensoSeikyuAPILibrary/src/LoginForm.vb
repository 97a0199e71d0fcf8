''' <summary>
''' Login dialog whose properties read and write the URL label, user ID box and password box
''' directly. Values set before showing appear in the fields, and values read afterwards are what
''' the user typed. The OK and Cancel buttons set DialogResult before closing, so the caller can
''' tell which one ended the dialog.
''' </summary>
Friend Class LoginForm

    ''' <summary>
    ''' 電請一般受付利用サイトURL
    ''' </summary>
    Friend Property SendURL() As String
        Set(value As String)
            Me.lblUrl.Text = value
        End Set
        Get
            Return Me.lblUrl.Text
        End Get
    End Property

    Friend Property UserId() As String
        Set(value As String)
            Me.txtUserId.Text = value
        End Set
        Get
            Return Me.txtUserId.Text
        End Get
    End Property

    Friend Property ReadOnlyUserId() As Boolean
        Set(value As Boolean)
            ' A read-only user ID box is left out of the Tab order and the password box is made
            ' active, so typing starts at the password; clearing the flag restores both.
            If value Then
                txtUserId.TabStop = False
                ActiveControl = txtPassword
            Else
                txtUserId.TabStop = True
                ActiveControl = txtUserId
            End If
            ' ReadOnly is assigned after the focus change, and the getter returns this flag, which
            ' SetFocus reads to choose the control to focus.
            Me.txtUserId.ReadOnly = value
        End Set
        Get
            Return Me.txtUserId.ReadOnly
        End Get
    End Property

    Friend Property Password() As String
        Set(value As String)
            Me.txtPassword.Text = value
        End Set
        Get
            Return Me.txtPassword.Text
        End Get
    End Property

    ''' <summary>
    ''' OKボタンクリックイベント
    ''' </summary>
    Private Sub cmdLogin_Click(sender As Object, e As EventArgs) Handles cmdLogin.Click

        ' OK処理を行う１
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' キャンセルボタンクリックイベント
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        ' キャンセル処理を行う！
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' フォーカス設定
    ''' </summary>
    Friend Sub SetFocus()
        ' Repeats the choice made in the ReadOnlyUserId setter, for a caller that needs focus
        ' placed again after the form is shown.
        If (Me.ReadOnlyUserId) Then
            ActiveControl = Me.txtPassword
            Me.txtPassword.Focus()
        Else
            ActiveControl = Me.txtUserId
            Me.txtUserId.Focus()
        End If
    End Sub

End Class
