' Reads and writes Shift_JIS CSV files through shared methods. IsShiftJIS decodes a file's bytes
' as Shift_JIS and encodes them back, then compares the two byte arrays. GetCSVFileData reads
' lines with TextFieldParser but splits fields with its own comma and quote rules. OutputCSVFile
' writes a DataTable as a caption header row followed by data rows, with every field quoted and
' CRLF line ends. All three methods turn I/O failures into DataAccessException with a message ID
' chosen by exception type.
Imports System.IO

Friend Class CsvUtil

#Region "コンストラクタ"
    ''' <summary>
    ''' The private constructor stops instances from being made, so the class is used only through
    ''' its shared members.
    ''' </summary>
    Private Sub New()
    End Sub

#End Region

#Region "public methods"

    ''' <summary>
    ''' CSV内がすべてシフトJISかどうかを調べる
    ''' </summary>
    ''' <param name="astrReadPath">調査するCSVのパス</param>
    ''' <returns>True:すべてシフトJIS False:シフトJISではないバイト列がある</returns>
    Friend Shared Function IsShiftJIS(ByVal astrReadPath As String) As Boolean

        ' Starts as True, so an empty file passes. Zero bytes decode to an empty string and encode
        ' back to zero bytes, so the lengths match and the loop never runs.
        Dim result As Boolean = True

        '読込
        Dim bytesIn() As Byte
        bytesIn = New Byte() {}

        ' The specific catches must come before the general Exception catch, or it would take
        ' every error. Access denied maps to S1DSM1002E with the file name and data path, a
        ' missing file to S1DSM1010E with the name and full path, and anything else to S1DSM1005E.
        Try
            bytesIn = File.ReadAllBytes(astrReadPath)

        Catch ex As UnauthorizedAccessException
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E, _
                                                New String() {Path.GetFileName(astrReadPath), _
                                                              FileUtil.GetDSDataPath(astrReadPath)}), ex)

        Catch ex As System.IO.FileNotFoundException
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1010E, _
                                         New String() {Path.GetFileName(astrReadPath), astrReadPath}), ex)

        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E, _
                                            New String() {Path.GetFileName(astrReadPath)}), ex, True)
        End Try

        'チェック
        Try
            ' Bytes that Shift_JIS cannot decode are replaced by the decoder's fallback character,
            ' so encoding the string again gives a different length or different bytes than the
            ' file held.
            Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("SHIFT_JIS")

            '文字列を読み込んで、エンコード
            Dim read_line As String = enc.GetString(bytesIn)

            'もう一度文字列をバイトにして、最初のバイト数と合致するかどうか
            Dim bytes2() As Byte = enc.GetBytes(read_line)
            ' The length is checked first so that the index loop below never reads past the end of
            ' bytes2.
            If bytesIn.Length <> bytes2.Length Then
                result = False

            Else
                For i As Integer = 0 To bytesIn.Length - 1
                    If bytesIn(i) <> bytes2(i) Then
                        result = False
                        Exit For
                    End If
                Next i
            End If
            '初期化

            bytesIn = Nothing
            bytes2 = Nothing

        Catch ex As Exception
            ' Any failure during the check, such as the encoding being unavailable, is reported as
            ' not Shift_JIS instead of being thrown.
            result = False
        End Try

        Return result

    End Function
    ''' <summary>
    ''' CSVファイルを読み込む
    ''' </summary>
    Friend Shared Function GetCSVFileData(ByVal astrReadPath As String) As IList(Of String())


        '返却データ格納用
        Dim rowData As New List(Of String())


        'セル情報格納用
        Dim columnData As List(Of String)
        'セル情報文字列
        Dim cellData As String = String.Empty


        ' Exceptions map to the same message IDs as in IsShiftJIS, and errors raised while reading
        ' lines fall into the general branch.
        Try
            'CSVファイルを読み込む
            Dim TxtReader As New FileIO.TextFieldParser(astrReadPath, System.Text.Encoding.GetEncoding("SHIFT_JIS"), False)

            Using TxtReader

                '行数分を繰り返す
                Do While (Not (TxtReader.EndOfData))

                    'インスタンス：行データ
                    columnData = New List(Of String)

                    '全データ取得
                    'RFC4180非準拠のため、独自で処理
                    'カンマ区切りごとに列分割
                    Dim txtRowData() As String = Split(TxtReader.ReadLine(), ",")
                    ' cellData carries text across pieces so that a quoted field containing commas
                    ' is rebuilt. For the line "a,b",c the pieces are "a, b" and c. The first
                    ' piece opens a quote without closing it, so cellData becomes "a, and a comma
                    ' is added back. Joining the next piece gives "a,b", which yields a,b. The
                    ' piece c is added as it is.
                    For i As Integer = LBound(txtRowData) To UBound(txtRowData)
                        'セルデータへ連結
                        cellData = cellData & txtRowData(i)

                        'セルデータに"があるか
                        If (Left(cellData, 1) = """") Then
                            'セルデータの最後にあるか
                            If (Right(cellData, 1) = """") Then
                                '最後の"の位置によって文字数が異なる
                                '(途中かスペアなしのどちらか)
                                If (Len(cellData) > 2) Then
                                    ' Strips only the outer quotes. For "abc", Len is 5, so Mid
                                    ' takes 3 characters from position 2 and gives abc. Doubled
                                    ' quotes inside the field are kept as they are.
                                    columnData.Add(Mid(cellData, 2, Len(cellData) - 2))
                                Else
                                    columnData.Add(String.Empty)
                                End If
                                'セルデータクリア
                                cellData = String.Empty
                            ElseIf (i = UBound(txtRowData)) Then
                                '前要素が""のデータが欠けてしまっている場合
                                columnData.Add(cellData)
                                ' A quote still open at the end of the line is kept with its
                                ' opening quote and the rejoined commas. Fields never span lines
                                ' because parsing works on one ReadLine at a time.
                                cellData = String.Empty
                            Else
                                cellData = cellData & ","
                            End If
                        Else
                            ' A piece that does not start with a quote, including one with a
                            ' leading space, is added word for word.
                            columnData.Add(cellData)
                            cellData = String.Empty
                        End If
                    Next
                    '行の設定
                    rowData.Add(columnData.ToArray())
                Loop

            End Using

        Catch ex As UnauthorizedAccessException
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E, _
                                                New String() {Path.GetFileName(astrReadPath), _
                                                              FileUtil.GetDSDataPath(astrReadPath)}), ex)

        Catch ex As System.IO.FileNotFoundException
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1010E, _
                                         New String() {Path.GetFileName(astrReadPath), astrReadPath}), ex)

        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E, _
                                            New String() {Path.GetFileName(astrReadPath)}), ex, True)
        End Try

        ' Each line becomes its own array, so rows can have different column counts.
        Return rowData


    End Function

    ''' <summary>
    ''' CSVファイルを出力する
    ''' </summary>
    Friend Shared Sub OutputCSVFile(ByVal aDataTable As DataTable, ByVal astrOutputPath As String)

        ' The outer catch maps access denied to S1DSM1003E with the file name and data path, and
        ' every other error to S1DSM1006E.
        Try

            '出力フォーマット定義と同一の並び順でCSVを出力する
            'データ行の出力
            Dim sjisEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding("SHIFT_JIS")
            ' sw starts as Nothing so the Finally block can run even when the StreamWriter
            ' constructor throws. The resulting failure of Close is swallowed by the inner catch.
            Dim sw As StreamWriter = Nothing
            Try

                Dim i As Integer

                ' False overwrites any existing file instead of appending to it.
                sw = New StreamWriter(astrOutputPath, False, sjisEnc)

                '１行目へはヘッダをつける
                For i = 0 To aDataTable.Columns.Count - 1
                    ' The header uses each column's Caption, not its ColumnName.
                    Dim strField As String = aDataTable.Columns(i).Caption
                    '全項目を"で制御
                    strField = """" & strField & """"
                    '書き込み
                    sw.Write(strField)

                    ' A comma goes only between fields, never after the last one.
                    If aDataTable.Columns.Count - 1 > i Then
                        sw.Write(CType(",", Char))
                    End If

                Next

                '改行
                sw.Write(vbCrLf)
                'ヘッダを除く

                For Each adr As DataRow In aDataTable.Rows

                    For i = 0 To aDataTable.Columns.Count - 1
                        ' A DBNull value gives an empty string, which is written as "". The text
                        ' is put between quotes without any change.
                        Dim strField As String = adr(i).ToString()
                        strField = """" & strField & """"
                        sw.Write(strField)
                        If aDataTable.Columns.Count - 1 > i Then
                            sw.Write(CType(",", Char))
                        End If
                    Next
                    '行終端
                    sw.Write(vbCrLf)

                Next

                ' Flushes the buffered text to the file before the Finally block closes the
                ' writer.
                sw.Flush()

            Finally
                Try

                    ' Errors while closing are ignored, so they neither hide the exception being
                    ' raised nor turn a successful write into a failure.
                    sw.Close()

                Catch ex As System.Exception
                    '終了処理時は何もしない

                End Try

            End Try

        Catch ex As UnauthorizedAccessException
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1003E, _
                        New String() {Path.GetFileName(astrOutputPath), _
                        FileUtil.GetDSDataPath(astrOutputPath)}), ex)

        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1006E, _
                        New String() {Path.GetFileName(astrOutputPath)}), ex, True)

        End Try


    End Sub

#End Region

End Class
