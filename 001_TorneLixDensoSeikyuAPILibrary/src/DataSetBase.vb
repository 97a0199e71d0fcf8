' Loads a DataSet from XML files whose tags use Japanese names, while program code uses English
' names. Subclasses set dataSet, directoryPath, fileName, convertNameArray and
' dataSetNameAfterConvert. ReadXML renames the data set to its XML names with
' ConvertNameForXmlFile, reads each file into it, and then puts the original names back with
' RestoreNameForProgram in a Finally block. The first conversion records the original table and
' column names in order, and the restore step matches them to dataSet.Tables by position.
Imports TorneLix.DataSetLibrary

Friend Class DataSetBase
#Region "メンバー変数"
    ''' <summary>
    ''' データセット
    ''' </summary>
    Protected dataSet As DataSet = Nothing

    ''' <summary>
    ''' directoryPath and fileName are combined by ReadXML to check that the file exists.
    ''' </summary>
    Protected directoryPath As String = Nothing
    Protected fileName As String = Nothing
    ''' <summary>
    ''' タグ名を書換え可能な状態かを表すフラグ
    ''' </summary>
    Protected hasTagName As Boolean = False
    ''' <summary>
    ''' 変換前のデータセット名
    ''' </summary>
    Protected dataSetNameBeforeConvert As String = Nothing
    ''' <summary>
    ''' 変換後のデータセット名
    ''' </summary>
    Protected dataSetNameAfterConvert As String = Nothing

    ''' <summary>
    ''' 変換前データテーブル名, カラム名
    ''' </summary>
    Protected dataTableNameBeforeConvert As New Dictionary(Of String, List(Of String))

    ''' <summary>
    ''' 英語名→日本語名変換用配列（KEY=英語名、VALUE=日本語名）
    ''' </summary>
    Protected convertNameArray As New Dictionary(Of String, String)


#End Region

#Region "メソッド"

    ''' <returns>読込み成功：True  読込み失敗：False</returns>
    Friend Function ReadXML() As Boolean


        ''データセットのクリア
        dataSet.Clear()

        ' The data set is cleared before these checks, so a False return leaves it empty.
        If Not FileUtil.FolderExists(directoryPath, "情報") Then
            Return False
        End If

        'ファイルの存在チェック
        If Not FileUtil.FileExists(IO.Path.Combine(directoryPath, fileName), "情報") Then
            Return False
        End If

        ' Each path in aFiles is read into the same data set, so rows from several files add up.
        Dim aFiles As IList(Of String) = FileUtil.GetFiles(directoryPath, fileName, dataSet.DataSetName, True)
        ' The Finally block restores the English names even when a read throws, so program code
        ' can still use the data set by those names.
        Try
            '情報定義書XMLの読込は日本語のまま行う
            ConvertNameForXmlFile(dataSet)

            For Each stFile As String In aFiles
                XmlUtil.ReadXmlEncDataSet(stFile, dataSet)

            Next stFile

        Finally
            'プログラムから使用する際には英語名に修正
            RestoreNameForProgram(dataSet)
        End Try

        ' AcceptChanges marks the loaded rows as Unchanged.
        dataSet.AcceptChanges()
        Return True
    End Function
    ''' <summary>
    ''' データセット名、データテーブル名、カラム名を英語から日本語に変換する
    ''' </summary>
    Friend Sub ConvertNameForXmlFile(ByVal dataSet As DataSet)

        '初回のみ、変換前のデータセット名、データテーブル名、カラム名を保持する
        If Not hasTagName Then
            '請求情報定義書を使用時のタグ名は日本語名
            dataSetNameBeforeConvert = dataSet.DataSetName

            '各データテーブルの名称、カラムの名称を保持

            For Each dt As DataTable In dataSet.Tables
                ' Runs only on the first call. Later calls reuse the names recorded here, even if
                ' the tables have changed since.
                Dim TableName As String = dt.TableName

                'Set columnName
                Dim ColumnNameList As New List(Of String)
                For Each dc As DataColumn In dt.Columns
                    ColumnNameList.Add(dc.ColumnName)
                Next
                ' The order in which tables are added here is the index that RestoreNameForProgram
                ' uses for Keys(i) and Values(i).
                dataTableNameBeforeConvert.Add(TableName, ColumnNameList)
            Next
            'XMLに書込済みフラグをTRUEにセット
            hasTagName = True
        End If
        'データセット名をXML書込用に変換
        dataSet.DataSetName = dataSetNameAfterConvert

        'データテーブル名、カラム名をXML書込用の日本語名に変換
        'それぞれのDataTableをループ
        For Each dt As DataTable In dataSet.Tables

            '変換用配列をループ
            For Each dic As KeyValuePair(Of String, String) In convertNameArray
                '英語のDataTable.TableNameと一致すれば日本語のDataTable.TableNameに変換
                If dic.Key = dt.TableName Then
                    ' Only tables listed in convertNameArray are renamed, and any others keep
                    ' their English names.
                    dt.TableName = dic.Value
                End If
            Next


            'それぞれのDataTableのカラム名をループ
            Dim ColumnNameList As New List(Of String)
            ' Every column takes its Caption as its ColumnName, so the Caption must already hold
            ' the XML tag name.
            For Each dc As DataColumn In dt.Columns
                'DataColumnのColumnName(TagName)にCaptionをセットする
                'カラム(Tag)をXMLに書込み時、設定するname属性値はCaptionに格納されている
                '現在のname属性値をColumnNameに編集しColumnName(TagName)に設定する
                dc.ColumnName = dc.Caption
            Next

        Next
    End Sub

    ''' <summary>
    ''' プログラムから使用する際に日本語名から英語名に修正する
    ''' </summary>
    Friend Sub RestoreNameForProgram(ByVal dataSet As DataSet)
        'DataSet名を英語に戻す
        dataSet.DataSetName = dataSetNameBeforeConvert

        '各テーブル,カラム名を英語名に戻す
        'それぞれのDataTableをループ
        Dim i As Integer = 0
        ' Restores by position, so the i-th table gets the i-th recorded name. This depends on the
        ' tables staying in the same order as they were at the first conversion.
        For Each dt As DataTable In dataSet.Tables
            'TableNameを日本語から英語に戻す
            dt.TableName = dataTableNameBeforeConvert.Keys(i)

            'カラム名を日本語から英語に戻す
            Dim j As Integer = 0
            ' j walks the column names recorded for table i and renames column j to match.
            While (j <= dataTableNameBeforeConvert.Values(i).Count - 1)
                dt.Columns.Item(j).ColumnName = dataTableNameBeforeConvert.Values(i)(j)
                j = j + 1
            End While
            i = i + 1
        Next
    End Sub

#End Region

End Class
