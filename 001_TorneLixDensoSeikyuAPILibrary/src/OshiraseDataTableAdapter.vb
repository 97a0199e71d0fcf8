' Stores notices per user in encrypted XML files. Reading formats ConstPath.GCstrOshiraseFileName
' with the user ID and merges every matching file into one table. Writing and deleting format
' ConstPath.GCstrOshiraseFile with the user ID. Each read and write is wrapped in the base rename
' and restore pair.
Imports System.ComponentModel
Imports TorneLix.DataSetLibrary

#Region "お知らせ情報"
''' <summary>
''' TransactionDataSet.お知らせ情報DataTable のためのデータ操作を提供します。
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
<System.ComponentModel.DataObject(True)> _
Friend Class OshiraseDataTableAdapter
    Inherits TableAdapterBase

#Region "デザイナ"
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()
        'REQUIRED FOR WINDOWS FORM DESIGNER SUPPORT
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If (disposing AndAlso (components IsNot Nothing)) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
#End Region

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
    End Sub

    Private components As System.ComponentModel.IContainer

#Region "コンストラクタ"
    Friend Sub New()
        MyBase.New()

        Me._fileNameFormat = ConstPath.GCstrOshiraseFileName
        Me._folderPath = ConstPath.GCstrOshiraseFolder
        Me._dataSetName = "業務情報"
        Me._dataTableName = "お知らせ情報"
    End Sub
#End Region

#Region "Fill"
    ''' <summary>
    ''' TransactionDataSet.お知らせ情報DataTable にデータを取得し入力します。
    ''' </summary>
    ''' <param name="dataTable">TransactionDataSet.お知らせ情報DataTable。</param>
    ''' <param name="strUserId">検索条件のユーザID。</param>
    ''' <returns>取得されたお知らせ情報の総レコード数を返します。</returns>
    Friend Overridable Function FillByUserId(ByVal dataTable As TransactionDataSet.OshiraseJohoDataTable, ByVal strUserId As String) As Integer
        Dim returnValue As Integer

        '引数チェック。
        If strUserId Is Nothing Then
            ' Only Nothing is rejected. An empty ID passes this check and skips the read below.
            Throw New ArgumentNullException("ユーザIDは省略不可です。")
        End If

        If MyBase.ClearBeforeFill = True Then
            dataTable.Clear()
        End If
        ' An empty ID returns the current row count without reading and without calling
        ' AcceptChanges.
        If Not strUserId = String.Empty Then
            Dim strFolder As String = ConstPath.GCstrOshiraseFolder
            ' A missing folder is treated as having no notices rather than as an error.
            If FileUtil.FolderExists(strFolder, "情報") = False Then
                Return dataTable.Rows.Count
            End If

            ' String.Format substitutes strUserId into the pattern's placeholder to give the
            ' file-name pattern handed to GetFiles.
            Dim strFileName As String = String.Format(ConstPath.GCstrOshiraseFileName, strUserId)
            Dim fileNames As IList(Of String) = FileUtil.GetFiles(strFolder, strFileName, Me._dataTableName, True)

            Try
                MyBase.ConvertNameForXmlFile(dataTable)
                ' Rows from every matched file are appended to the same table in the order the
                ' list returns them.
                For Each fileName As String In fileNames
                    XmlUtil.ReadXmlEnc(fileName, dataTable)
                Next
            Finally
                MyBase.RestoreNameForProgram(dataTable)
            End Try
            ' This marks the loaded rows Unchanged, so later change tracking starts from what the
            ' files held.
            dataTable.AcceptChanges()
        End If

        returnValue = dataTable.Rows.Count
        Return returnValue
    End Function
#End Region

#Region "Update"
    Friend Overridable Function Update(ByVal dataTable As TransactionDataSet.OshiraseJohoDataTable, ByVal userId As String) As Integer
        Dim returnValue As Integer = 0
        Try
            MyBase.ConvertNameForXmlFile(dataTable)
            XmlUtil.WriteXmlEnc(String.Format(ConstPath.GCstrOshiraseFile, userId), dataTable)
            ' If the write succeeds the result is 1. An exception propagates after the names are
            ' restored, so 0 is never returned.
            returnValue += 1
        Finally
            MyBase.RestoreNameForProgram(dataTable)
        End Try
        ' This is reached only after a successful write, so the table's pending changes are kept
        ' when the write fails.
        dataTable.AcceptChanges()
        Return returnValue
    End Function
#End Region

#Region "DeleteByUserId"
    Friend Overridable Function DeleteByUserId(ByVal userId As String) As Boolean
        '引数チェック。
        If userId Is Nothing Then
            Throw New ArgumentNullException("ユーザIDは省略不可です。")
        End If

        Dim returnValue As Boolean
        Try
            ' An empty ID, or a file that does not exist, still leads to a result of True without
            ' anything being deleted.
            If Not String.Empty.Equals(userId) Then

                Dim strFileName As String = String.Format(ConstPath.GCstrOshiraseFile, userId)
                If FileUtil.FileExists(strFileName, "情報") Then
                    FileUtil.DeleteFile(strFileName, Me._dataTableName)
                End If

            End If
            returnValue = True
        Catch ex As Exception
            ' Any failure during the deletion is reported as False. The null check above stays
            ' outside the Try, so its exception reaches the caller.
            returnValue = False
        End Try
        Return returnValue
    End Function
#End Region

End Class
#End Region
