' Backs a settings window for proxy authentication. On load it fills a two-item on/off combo box,
' reads the proxyAuth value from a per-user app.config XML file to select the matching item, and
' loads the stored proxy user ID and password from named settings in SQLite. Buttons reload that
' file, open an install folder with the shell, save the ID and password, and close the window.
' clsSQLite must be set on load before any settings read or write. The combo box must be filled
' before the file value selects an index, and init keeps that order.
Imports System.IO
Imports System.Xml
Imports kaigodenso.SQLiteManager

Public Class frmNWSetting

    ''' <summary>
    ''' SQLiteのデータベースマネージャクラスをセット
    ''' </summary>
    Private _clsSQLite As kaigodenso.SQLiteManager.SQLite
    ''' <summary>
    ''' Holds the database manager used by the settings reads and by the registration transaction.
    ''' It is set from SQLite.GetInstance on load, so it is Nothing until Load runs.
    ''' </summary>
    Public Property clsSQLite() As SQLiteManager.SQLite
        Get
            Return _clsSQLite
        End Get
        Set(ByVal Value As SQLiteManager.SQLite)
            _clsSQLite = Value
        End Set
    End Property

    Private Sub frmNWSetting_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        MyLogger.Info("[frmNWSetting_Load] START")
        MyLogger.Info("[ネットワーク設定画面を起動しました]")
        Try
            ' This must come before init, because setProxyUserIDPass passes clsSQLite to each
            ' settings read.
            clsSQLite = SQLite.GetInstance

            init()

        Catch ex As Exception
            ' Any failure during loading, such as an unreadable config file, goes to the error
            ' dialog and the window stays open with whatever was filled so far.
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' プロキシ設定ファイルの再読み込み
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnReLoadProxySetting_Click(sender As System.Object, e As System.EventArgs) Handles btnReLoadProxySetting.Click
        MyLogger.Info("[btnReLoadProxySetting_Click] START")
        MyLogger.Info("[ネットワーク設定画面] 設定ファイルの再読み込み")
        Try
            Dim msg As String = String.Empty

            ' Reloading also resets the combo box selection to the file's value; for example, a
            ' file holding 1 selects する.
            Dim retProxyTxt As String = setUserProxySet()
            ' Only "0" counts as off. The empty string returned when the file is absent shows no
            ' completion message.
            If retProxyTxt = "0" Then
                msg = "再読み込みが終了しました。プロキシ認証を行わない設定となっています。"
            ElseIf retProxyTxt <> String.Empty Then
                msg = "再読み込みが終了しました。プロキシ認証を行う設定となっています。"
            End If

            '終了メッセージBOX出力
            If msg <> String.Empty Then
                MessageBox.Show(msg,
                                "情報",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information,
                                MessageBoxDefaultButton.Button2)
            End If
            ' This is logged even when the file is missing, and the value is then empty.
            MyLogger.Info("[ネットワーク設定画面] Proxy設定:" & retProxyTxt & "]")
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
        MyLogger.Info("[btnReLoadProxySetting_Click] END")
    End Sub

    Private Sub btnOpenProxyDir_Click(sender As System.Object, e As System.EventArgs) Handles btnOpenProxyDir.Click
        MyLogger.Info("[btnOpenProxyDir_Click] START")

        Try

            Dim winDir As String = String.Empty

            If Environment.Is64BitOperatingSystem = True Then
                ' 64ビットOSのとき
                MyLogger.Info("[64ビットOS]")
                ' On a 64-bit OS the 32-bit Program Files folder is used, for example C:\Program
                ' Files (x86)\kaigo\eSeikyuClient.
                winDir = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)
            Else
                ' 32ビットOSのとき
                MyLogger.Info("[32ビットOS]")
                winDir = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
            End If

            Dim proxyDir As String = "kaigo\eSeikyuClient"
            Dim proxyPath = Path.Combine(winDir, proxyDir)
            MyLogger.Info("[ネットワーク設定画面] " & proxyPath)
            'ディレクトリ
            If Directory.Exists(proxyPath) Then
                ' Process.Start with a folder path opens that folder in the shell's file browser.
                System.Diagnostics.Process.Start(proxyPath)
            Else
                MyLogger.Info("[プロキシ設定フォルダが存在しません] " & proxyPath)
                ' The message ends with the path that was checked, so the user can see which
                ' folder was expected.
                MessageBox.Show("プロキシ設定フォルダが存在しません。" & vbCrLf & "【伝送請求APIライブラリ】がインストールされているかご確認ください。" & proxyPath,
                                "情報",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning,
                                MessageBoxDefaultButton.Button2)
            End If
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try

        MyLogger.Info("[btnOpenProxyDir_Click] END")
    End Sub

    ''' <summary>
    ''' プロキシ認証のユーザ情報登録処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnProxyUserRegist_Click(sender As System.Object, e As System.EventArgs) Handles btnProxyUserRegist.Click
        MyLogger.Info("[btnProxyUserRegist_Click] START")

        Try
            Dim proxyUserID As String = txtProxyUserID.Text.Trim
            Dim proxyUserPass As String = txtProxyUserPass.Text.Trim

            Dim result As DialogResult
            result = MessageBox.Show("サイレントモード時にプロキシ認証で使用するユーザ情報を登録します",
                                     "確認",
                                     MessageBoxButtons.YesNo,
                                     MessageBoxIcon.Question,
                                     MessageBoxDefaultButton.Button2)

            ' Only a Yes answer writes. After No the database is untouched, but the text boxes are
            ' still refreshed below.
            If result = Windows.Forms.DialogResult.Yes Then
                ' A False return means one of the two writes failed and was rolled back, so no
                ' success message appears.
                If proxyUserRegist() = True Then
                    MessageBox.Show("ユーザ情報を登録しました。",
                                    "情報",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information,
                                    MessageBoxDefaultButton.Button1)
                End If
            End If

            ' Reloads both text boxes from the database. This replaces the typed values with the
            ' stored ones, so after a save they show the trimmed values.
            setProxyUserIDPass()

        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
        MyLogger.Info("[btnProxyUserRegist_Click] END")
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        MyLogger.Info("[btnClose_Click] START")
        Try
            ' The file is read again only to log the current setting. If the file is missing, a
            ' warning box appears before the window closes. An exception is shown in the error
            ' dialog and the window still closes.
            Dim proxySet As String = setUserProxySet()
            MyLogger.Info("[ネットワーク設定画面 Close] Proxy設定：" & proxySet)
            Me.Close()
        Catch ex As Exception
            ErrDialog.ErrorDialogOpen(ex, "")
            Me.Close()
        End Try
        MyLogger.Info("[btnClose_Click] END")
    End Sub


    Private Sub init()
        MyLogger.Info("[init] START")
        Try

            ' Order matters here: the combo box needs its two items before setUserProxySet assigns
            ' SelectedIndex from the file.
            setcmbProxySet()

            setUserProxySet()

            setProxyUserIDPass()

        Catch ex As Exception
            ' The exception is rethrown so that the Load handler shows the error dialog.
            Throw ex
        End Try
        MyLogger.Info("[init] END")
    End Sub

    ''' <summary>
    ''' プロキシ認証情報の取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setProxyUserIDPass()
        MyLogger.Info("[setProxyUserIDPass] START")

        Try
            '前処理
            Dim m_cmclass As New m_common_settings
            ' Each value is looked up by a fixed settings name, and proxyUserRegist writes under
            ' the same two names.
            Dim proxyUserID As String = m_cmclass.getByName("PROXY_USERID", clsSQLite)
            Dim proxyUserPass As String = m_cmclass.getByName("PROXY_USERPASSWD", clsSQLite)

            txtProxyUserID.Text = proxyUserID
            txtProxyUserPass.Text = proxyUserPass

        Catch ex As Exception
            Throw ex
        End Try
        MyLogger.Info("[setProxyUserIDPass] END")
    End Sub

    ''' <summary>
    ''' ユーザーのProxy設定を取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Function setUserProxySet() As String
        MyLogger.Info("[setUserProxySet] START")
        Try
            ' プロキシ設定ファイルのパスを取得
            Dim dirPath As String = "S1CLOfficeClient\kaigo"
            Dim proxystg As String = "app.config"
            Dim profile_path As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            ' This points to the per-user file that the library and the client keep under the
            ' roaming ApplicationData folder, e.g.
            ' C:\Users\name\AppData\Roaming\S1CLOfficeClient\kaigo\app.config.
            Dim proxyPath As String = Path.Combine(profile_path, dirPath, proxystg)

            MyLogger.Info("[プロキシ設定ファイルパス] " & proxyPath)
            ' A missing file shows a warning and returns an empty string, which leaves the combo
            ' box at its default index 0.
            If Not File.Exists(proxyPath) Then
                MyLogger.Info("[プロキシ設定ファイルパスが存在しません] " & proxyPath)
                MessageBox.Show("プロキシ設定ファイルパスが存在しません。" & vbCrLf & "【伝送請求APIライブラリ】がインストールされているかご確認ください。" & proxyPath,
                                "情報",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning,
                                MessageBoxDefaultButton.Button2)
                Return String.Empty
            End If
            ' プロキシ設定ファイル読み込み
            Dim xmldoc As New XmlDocument
            xmldoc.Load(proxyPath)
            ' Only a proxyAuth element directly under the root element is found; if it is absent,
            ' the text is empty.
            Dim proxyNode As XmlNode = xmldoc.DocumentElement.SelectSingleNode("proxyAuth")
            ' The text becomes the combo box index, so 0 selects しない and 1 selects する. Callers get
            ' the raw text back, not the index.
            Dim proxyTxt = If(proxyNode IsNot Nothing, proxyNode.InnerText, "")

            ' ユーザーの現在設定を取得
            cmbProxySet.SelectedIndex = CInt(proxyTxt)
            Return proxyTxt
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' proxy設定コンボボックスの設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setcmbProxySet()
        MyLogger.Info("[setcmbProxySet] START")

        Try
            ' Item positions carry meaning: index 0 is off and index 1 is on, matching the numeric
            ' proxyAuth values read from the config file.
            Dim strProxySet() As String = New String() {"しない", "する"}
            cmbProxySet.Items.Clear()
            For Each strvalue In strProxySet
                cmbProxySet.Items.Add(strvalue)
            Next
            ' Sets the default selection before the file value is applied.
            cmbProxySet.SelectedIndex = 0

        Catch ex As Exception
            Throw ex
        End Try
        MyLogger.Info("[setcmbProxySet] END")
    End Sub

    ''' <summary>
    ''' Saves the trimmed ID and password as two named settings inside one transaction, so a failure
    ''' on either write rolls both back. Returns True only when both writes succeed.
    ''' </summary>
    Private Function proxyUserRegist() As Boolean
        MyLogger.Info("[proxyUserRegist] START")
        Try


            MyLogger.Info("[txtProxyUserID] " & txtProxyUserID.Text.Trim)
            ' The password is logged as asterisks of the same length; for example, a six-character
            ' password logs ******.
            MyLogger.Info("[txtProxyUserPass] " & New String("*"c, txtProxyUserPass.Text.Trim.Length))

            'management用変数インスタンス
            Dim m_cm_setting As New m_common_settings

            ' Both writes below run inside this transaction.
            clsSQLite.BeginTransaction()

            'ユーザー登録処理
            m_cm_setting.Name = "PROXY_USERID"
            ' One settings object is reused: Name and Data are overwritten for the second setting
            ' after the first has been written.
            m_cm_setting.Data = txtProxyUserID.Text.Trim
            MyLogger.Info("[txtProxyUserIDを登録します]")
            If m_cm_setting.regist = False Then
                clsSQLite.Rollback()
                Return False
            End If

            'ユーザー登録処理
            m_cm_setting.Name = "PROXY_USERPASSWD"
            m_cm_setting.Data = txtProxyUserPass.Text.Trim
            MyLogger.Info("[txtProxyUserPassを登録します]")
            If m_cm_setting.regist = False Then
                clsSQLite.Rollback()
                Return False
            End If

            clsSQLite.EndTransaction()

            Return True

        Catch ex As Exception
            ' The exception is rethrown to the click handler, which shows the error dialog.
            Throw ex
        Finally
            clsSQLite.Rollback()
        End Try

    End Function

End Class
