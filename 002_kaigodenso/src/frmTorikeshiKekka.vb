' Shows the items of a cancellation result passed in through the constructor as grid rows and lets
' the user save each row's result data to a file. Load clears the grid and Shown fills it, so the
' result must be set before the form is shown. Each row's 取得 button cell reads the stream held in
' that row's torikeshi_kekka cell, saves its bytes to a path the user picks, and puts a fresh
' stream back into the cell.
Imports TorneLix.DensoSeikyuAPILibrary.ResultClass

Public Class frmTorikeshiKekka
    ''' <summary>
    ''' Read without a null check in dispShomeiTorikeshiKekkaResult, so it must not be Nothing when
    ''' the form is shown.
    ''' </summary>
    Public Property shomeiTorikeshiKekkaResult As ShomeiTorikeshiKekkaResult

    Public Sub New(ByVal valShomeiTorikeshiKekkaResult As ShomeiTorikeshiKekkaResult)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.shomeiTorikeshiKekkaResult = valShomeiTorikeshiKekkaResult
    End Sub


    ''' <summary>
    ''' Load runs before Shown, so the grid cleared here is filled again in Shown; errors from init
    ''' go to the error dialog instead of escaping.
    ''' </summary>
    Private Sub frmTorikeshiKekka_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            init()

        Catch ex As Exception
            'エラーダイアログ表示
            ErrDialog.ErrorDialogOpen(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike Load, this handler has no Try, so an exception while filling the grid is not routed
    ''' to the error dialog.
    ''' </summary>
    Private Sub frmTorikeshiKekka_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        Me.dispShomeiTorikeshiKekkaResult()
        Me.sttsTorikeshiKekka.Text = String.Empty

    End Sub

    ''' <summary>
    ''' Appends a row whose number is the 14-digit timestamp followed by "00000", which is 19
    ''' characters, with a file name of that value plus ".zip". No stream is set in its
    ''' torikeshi_kekka cell, so its 取得 button returns at the Nothing check.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Dim nowTime As DateTime = DateTime.Now

        dgvTorikeshiKekkaList.Rows.Add()
        Dim RowIndex As Integer = dgvTorikeshiKekkaList.Rows.Count - 1

        With dgvTorikeshiKekkaList.Rows(RowIndex)


            ' "HH" is the 24-hour hour, so 14:05:09 gives 140509 in this part.
            .Cells("torikeshi_totatsu_bango").Value =
                nowTime.ToString("yyyyMMddHHmmss", System.Globalization.DateTimeFormatInfo.InvariantInfo) & "00000"

            .Cells("torikeshi_totatsu_bango").ReadOnly = True

            .Cells("torikeshi_kekka_flg").Value = True
            .Cells("torikeshi_syutokubtn").Value = "取得"

            ' The same nowTime is used, so the file name always matches the row's number.
            .Cells("file_name").Value =
                nowTime.ToString("yyyyMMddHHmmss", System.Globalization.DateTimeFormatInfo.InvariantInfo) & "00000.zip"
            .Cells("file_name").ReadOnly = True

        End With

    End Sub

    Private Sub dgvTorikeshiKekkaList_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTorikeshiKekkaList.CellContentClick

        Dim senderGrid As DataGridView = DirectCast(sender, DataGridView)
        Dim rowIndex As Integer = e.RowIndex

        ' Header clicks have a RowIndex of -1 and are skipped; the column is matched by name, so
        ' the column order does not matter.
        If rowIndex >= 0 AndAlso senderGrid.Columns(e.ColumnIndex).Name.Equals("torikeshi_syutokubtn") Then

            Me.torikeshiKekka_fileSystem(rowIndex)

        End If

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub


    Private Sub init()

        Me.init_controles()

    End Sub

    Private Sub init_controles()

        dgvTorikeshiKekkaList.Rows.Clear()

    End Sub

    Private Sub dispShomeiTorikeshiKekkaResult()

        ' Clearing first keeps a repeated call from adding duplicate rows; when the list is
        ' Nothing, the grid stays empty.
        dgvTorikeshiKekkaList.Rows.Clear()

        If Not (Me.shomeiTorikeshiKekkaResult.torikeshiKekkaInfoList Is Nothing) Then

            For Each torikeshiKekkaInfo As TorikeshiKekkaInfo In Me.shomeiTorikeshiKekkaResult.torikeshiKekkaInfoList

                dgvTorikeshiKekkaList.Rows.Add()
                Dim RowIndex As Integer = dgvTorikeshiKekkaList.Rows.Count - 1

                With dgvTorikeshiKekkaList.Rows(RowIndex)

                    .Cells("torikeshi_totatsu_bango").Value = torikeshiKekkaInfo.torikeshiTotatsuNo
                    .Cells("torikeshi_kekka_flg").Value = torikeshiKekkaInfo.torikeshiKekkaFlag
                    ' The value is kept in the cell as it is, and torikeshiKekka_fileSystem later
                    ' reads it as an IO.Stream.
                    .Cells("torikeshi_kekka").Value = torikeshiKekkaInfo.torikeshiKekka
                    .Cells("file_name").Value = torikeshiKekkaInfo.torikeshiKekkaFileName
                    .Cells("torikeshi_syutokubtn").Value = "取得"

                End With

            Next

        Else

        End If

    End Sub

    Private Sub torikeshiKekka_fileSystem(ByVal rowIndex As Integer)

        ' The result cell holds the stream placed there by dispShomeiTorikeshiKekkaResult; it is
        ' read to its end and closed by the Using below, and a new stream over its bytes is put
        ' back in the cell.
        Dim torikeshiKekka_fileStream As IO.Stream = Me.dgvTorikeshiKekkaList.Rows(rowIndex).Cells("torikeshi_kekka").Value
        ' Rows added by Button2 hold no stream and end here without opening a dialog.
        If torikeshiKekka_fileStream Is Nothing Then
            Return
        End If

        Dim saveFileDialog As New SaveFileDialog()

        saveFileDialog.FileName = Me.dgvTorikeshiKekkaList.Rows(rowIndex).Cells("file_name").Value.ToString()
        saveFileDialog.InitialDirectory = "C:\"
        saveFileDialog.Filter = "HTMLファイル(*.html;*.htm)|*.html;*.htm|すべてのファイル(*.*)|*.*"
        ' FilterIndex is 1-based, so 2 selects the all-files filter and a .zip default name stays
        ' visible.
        saveFileDialog.FilterIndex = 2
        saveFileDialog.Title = "保存先のファイルを選択してください"
        saveFileDialog.RestoreDirectory = True
        saveFileDialog.OverwritePrompt = True
        saveFileDialog.CheckPathExists = True

        ' If the user cancels, the stream is neither read nor replaced.
        If saveFileDialog.ShowDialog() = DialogResult.OK Then

            Dim fileBinary As Byte() = Nothing
            ' In VB the bound is the upper index, so this buffer holds 32769 bytes.
            Dim buffer As Byte() = New Byte(32768) {}

            Using torikeshiKekka_fileStream
                Using memoryStream As New System.IO.MemoryStream()

                    While (True)
                        ' Read may return fewer bytes than asked, so only readSize bytes are
                        ' copied; 0 means end of stream.
                        Dim readSize As Integer = torikeshiKekka_fileStream.Read(buffer, 0, buffer.Length)
                        If readSize > 0 Then
                            memoryStream.Write(buffer, 0, readSize)
                        Else
                            Exit While
                        End If
                    End While

                    fileBinary = memoryStream.ToArray()

                End Using
            End Using

            ' Without this, the cell would keep the stream closed above, and a second click on the
            ' same row would fail on Read.
            Me.dgvTorikeshiKekkaList.Rows(rowIndex).Cells("torikeshi_kekka").Value = New System.IO.MemoryStream(fileBinary)

            ' False overwrites any existing file instead of appending; the dialog has already
            ' asked about overwriting.
            My.Computer.FileSystem.WriteAllBytes(saveFileDialog.FileName, fileBinary, False)

        End If

    End Sub

End Class
