' Keeps お知らせ取得情報 rows as XML files in one folder and loads them into a typed data table. Each fill
' method builds a file name pattern from a ConstPath format, lists the matching files, reads them
' into the table one by one, and then accepts changes so the loaded rows count as unchanged.
' Around every read or write, the table's names are switched for the XML files and restored in a
' Finally block. Update writes added or changed rows and deletes files for deleted rows.
' DeleteByUserId removes a single user's file.
Imports System.ComponentModel
Imports TorneLix.DataSetLibrary.TransactionDataSet

<ToolboxItem(True)>
<DataObject(True)>
Friend Class OshiraseShutokuTableAdapter
	Inherits TableAdapterBase

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New(ByVal container As System.ComponentModel.IContainer)
		' Runs the parameterless constructor first, so the file name format, folder and XML names
		' are set before the adapter is added to the container.
		MyClass.New()
		If (container IsNot Nothing) Then
			container.Add(Me)
		End If
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		components = New System.ComponentModel.Container()
	End Sub

	''' <summary>
	''' その他の初期化処理を行う
	''' </summary>
	Friend Sub New()
		'ファイル出力用フォーマット
		Me._fileNameFormat = ConstPath.GCstrOshiraseInfoFileName
		'ファイル出力フォルダ
		Me._folderPath = ConstPath.GCstrOshiraseFolder
		' Xmlファイル用テーブル名
		Me._dataSetName = "業務情報"
		' This table name is also the label passed to FileUtil when listing and deleting files.
		Me._dataTableName = "お知らせ取得情報"
	End Sub

	''' <summary>
	''' アドイン区分(代理人関連・事務所関連)に対応した行を返します。
	''' </summary>
	''' <param name="dataTable">業務情報</param>
	''' <param name="strJigyoshoNo">事業所番号</param>
	''' <returns> 取得件数</returns>
	''' <remarks></remarks>
	Friend Overridable Function FillByJigyoshoNo(ByVal dataTable As OshiraseShutokuJohoDataTable, strJigyoshoNo As String) As Integer
		' Nothing throws, but an empty string skips the search and just returns the current row
		' count.
		If strJigyoshoNo Is Nothing Then Throw New ArgumentNullException("事業所番号は省略不可です。")

		' When ClearBeforeFill is False, the loaded rows are added to the existing ones, and the
		' returned count includes both.
		If Me.ClearBeforeFill Then dataTable.Clear()

		' ファイル検索
		If strJigyoshoNo <> String.Empty Then
			Dim strFolderPath As String = ConstPath.GCstrOshiraseFolder
			If FileUtil.FolderExists(strFolderPath, "情報") Then
				'事業所のファイル
				Dim HJfile As String = String.Format(ConstPath.GCstrOshiraseInfoFileName, "HJ" & strJigyoshoNo & "*")
				'代理人のファイル
				Dim HKfile As String = String.Format(ConstPath.GCstrOshiraseInfoFileName, "HK" & strJigyoshoNo & "*")
				'ファイル一覧を取得する
				Dim fileListHJ As IList(Of String) = FileUtil.GetFiles(strFolderPath, HJfile, Me._dataTableName, True)
				' For number 1234567, the patterns put "HJ1234567*" and "HK1234567*" into the file
				' name format. HJ files are read before HK files.
				Dim fileListHK As IList(Of String) = FileUtil.GetFiles(strFolderPath, HKfile, Me._dataTableName, True)

				Try
					' The names must be in their XML form while ReadXmlEnc runs. The Finally block
					' restores them even if a file fails to read.
					ConvertNameForXmlFile(dataTable)
					' ファイルを一つづつロードする
					For Each file As String In fileListHJ
						XmlUtil.ReadXmlEnc(file, dataTable)
					Next
					' ファイルを一つづつロードする
					For Each file As String In fileListHK
						XmlUtil.ReadXmlEnc(file, dataTable)
					Next
				Finally
					' プログラムコードのためのプロパティ名に戻す。
					RestoreNameForProgram(dataTable)
				End Try
				' Marks the loaded rows Unchanged. Without this they would stay Added, and a later
				' Update would write them back out.
				dataTable.AcceptChanges()
			End If
		End If

		Return dataTable.Rows.Count
	End Function

	''' <summary>お知らせ取得情報のデータテーブルを返す。</summary>
	''' <param name="dataTable">業務情報</param>
	''' <returns> 取得件数</returns>
	Friend Overridable Function FillByDairinin(ByVal dataTable As OshiraseShutokuJohoDataTable) As Integer
		If Me.ClearBeforeFill Then dataTable.Clear()

		' ファイル検索
		Dim strFolderPath As String = ConstPath.GCstrOshiraseFolder
		If FileUtil.FolderExists(strFolderPath, "情報") Then
			'代理人のファイル
			Dim HDfile As String = String.Format(ConstPath.GCstrOshiraseInfoFileName, "HD*")
			'ファイル一覧を取得する
			Dim fileListHD As IList(Of String) = FileUtil.GetFiles(strFolderPath, HDfile, Me._dataTableName, True)

			Try
				ConvertNameForXmlFile(dataTable)
				' ファイルを一つづつロードする
				For Each file As String In fileListHD
					XmlUtil.ReadXmlEnc(file, dataTable)
				Next
			Finally
				' プログラムコードのためのプロパティ名に戻す。
				RestoreNameForProgram(dataTable)
			End Try
			dataTable.AcceptChanges()
		End If

		Return dataTable.Rows.Count
	End Function

	''' <summary>
	''' 指定されたユーザーIDの行を返します。
	''' </summary>
	''' <param name="dataTable">業務情報</param>
	''' <param name="userId">ユーザーID</param>
	''' <returns> 取得件数</returns>
	''' <remarks></remarks>
	Friend Overridable Function FillByUserId(ByVal dataTable As OshiraseShutokuJohoDataTable, ByVal userId As String) As Integer
		If userId Is Nothing Then Throw New ArgumentNullException("ユーザIDは省略不可です。")

		If Me.ClearBeforeFill Then dataTable.Clear()

		' ファイル検索
		If userId <> String.Empty Then
			Dim strFolderPath As String = ConstPath.GCstrOshiraseFolder
			If FileUtil.FolderExists(strFolderPath, "情報") Then

				' The userId is inserted with no wildcard, so only files matching that exact name
				' are read.
				Dim fileName As String = String.Format(ConstPath.GCstrOshiraseInfoFileName, userId)
				'ファイル一覧を取得する
				Dim fileList As IList(Of String) = FileUtil.GetFiles(strFolderPath, fileName, Me._dataTableName, True)

				Try
					ConvertNameForXmlFile(dataTable)
					' ファイルを一つづつロードする
					For Each file As String In fileList
						XmlUtil.ReadXmlEnc(file, dataTable)
					Next
				Finally
					' プログラムコードのためのプロパティ名に戻す。
					RestoreNameForProgram(dataTable)
				End Try
				dataTable.AcceptChanges()
			End If
		End If

		Return dataTable.Rows.Count
	End Function

	''' <summary>
	''' お知らせ取得情報の更新を行う
	''' </summary>
	''' <param name="dataTable">業務情報</param>
	''' <param name="userId">ユーザーID</param>
	''' <returns>削除・更新件数</returns>
	''' <remarks></remarks>
	Friend Overridable Function Update(ByVal dataTable As OshiraseShutokuJohoDataTable, ByVal userId As String) As Integer
		Dim updateRowCount As Integer = 0

		Try
			' The names stay in their XML form for both the writes and the deletes, and are
			' restored in Finally.
			ConvertNameForXmlFile(dataTable)

			' 追加、変更行
			Dim addModifiedDataTable As DataTable = dataTable.GetChanges(DataRowState.Added Or DataRowState.Modified)
			If addModifiedDataTable IsNot Nothing Then

				'1行づつ同じテータセットを利用
				Dim targetDataSet As New DataSet
				' Copies the typed set's name so the written XML keeps the same root element that
				' the fill methods read.
				targetDataSet.DataSetName = dataTable.DataSet.DataSetName
				For Each row As DataRow In addModifiedDataTable.Rows
					' Reset empties the set from the previous row, so each write holds only the
					' current row. After Merge, Tables(0) is a table with that row's schema.
					targetDataSet.Reset()
					targetDataSet.Merge(New DataRow() {row})
					' Every added or changed row is written to the path built from the userId
					' argument.
					XmlUtil.WriteXmlEnc(String.Format(ConstPath.GCstrOshiraseInfoFile, userId), targetDataSet.Tables(0))
					updateRowCount += 1
				Next
			End If

			' 削除行
			Dim deletedDataTable As DataTable = dataTable.GetChanges(DataRowState.Deleted)
			If deletedDataTable IsNot Nothing Then
				For Each row As DataRow In deletedDataTable.Rows
					' Deleted rows only expose their Original version. Reading the current value
					' would throw, so the user ID is taken from the original.
					Dim drUserId As String = row(dataTable.userIDColumn.ColumnName, DataRowVersion.Original).ToString
					FileUtil.DeleteFile(String.Format(ConstPath.GCstrOshiraseInfoFile, drUserId), dataTable.TableName)
					updateRowCount += 1
				Next
			End If
		Finally
			' プログラムコードのためのプロパティ名に戻す。
			RestoreNameForProgram(dataTable)
		End Try
		' Outside the Try, so if a write or delete throws, the changes stay pending.
		dataTable.AcceptChanges()
		Return updateRowCount
	End Function

	''' <summary>ユーザIDのレコードを削除</summary>
	''' <returns>削除が成功ならTrue</returns>
	''' <remarks></remarks>
	Friend Overridable Function DeleteByUserId(ByVal userId As String) As Boolean
		If userId Is Nothing Then Throw New ArgumentNullException("ユーザIDは省略不可です。")

		Try
			' An empty ID deletes nothing but still returns True, as does an ID whose file does
			' not exist.
			If Not String.Empty.Equals(userId) Then
				Dim filePath As String = String.Format(ConstPath.GCstrOshiraseInfoFile, userId)
				If FileUtil.FileExists(filePath, "情報") Then FileUtil.DeleteFile(filePath, Me._dataTableName)
			End If
			Return True
		Catch ex As Exception
			' Any exception while checking or deleting is turned into False instead of being
			' passed up.
			Return False
		End Try
	End Function
End Class
