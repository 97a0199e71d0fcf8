' Base component for adapters that persist a DataTable to XML files. Subclasses set the folder,
' file pattern and file-side names. ConvertNameForXmlFile swaps the data set, table and column
' names to their file-side forms, and RestoreNameForProgram puts back the names captured on the
' first conversion. The two must be called as a pair, convert first, around each read or write.
Imports System.ComponentModel

<System.ComponentModel.ToolboxItem(False)> _
<System.ComponentModel.DataObject(True)> _
Friend Class TableAdapterBase
    Inherits Global.System.ComponentModel.Component

#Region "メンバー"
    Dim _clearBeforeFill As Boolean
    '変換済フラグ。
    Dim hasTagName As Boolean = False

    Dim _dataSetNameBeforeConvert As String = String.Empty
    Dim _dataTableNameBeforeConvert As String = String.Empty
    Dim _columnNameListBeforeConvert As New List(Of String)

    Protected _dataSetName As String = String.Empty
    Protected _dataTableName As String = String.Empty
    Protected _columnNameList As New List(Of String)
    Protected _folderPath As String = String.Empty
    Protected _fileNameFormat As String = String.Empty
#End Region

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

    Friend Sub New()
        MyBase.New()
        ' Fill methods clear the table by default unless a caller sets this to False.
        Me.ClearBeforeFill = True
    End Sub

#Region "プロパティ"
    ''' <summary>
    ''' GetDataやFillで内容をクリアするか取得または設定します。
    ''' </summary>
    Friend Property ClearBeforeFill() As Boolean
        Get
            Return Me._clearBeforeFill
        End Get
        Set(ByVal value As Boolean)
            Me._clearBeforeFill = value
        End Set
    End Property
#End Region

#Region "内部メソッド"
    Protected Overridable Sub ValidatePath()
        Dim strPath As String = Me._folderPath.Replace("/*", String.Empty)

        If FileUtil.FolderExists(strPath, "情報") = False Then
            FileUtil.CreateFolder(strPath, Me._dataTableName)
        End If
    End Sub

    Protected Sub ConvertNameForXmlFile(ByVal dataTable As DataTable)
        If Me.hasTagName = False Then
            ' The table must belong to a DataSet; dataTable.DataSet is used directly here and
            ' below.
            Me._dataSetNameBeforeConvert = dataTable.DataSet.DataSetName
            Me._dataTableNameBeforeConvert = dataTable.TableName
            For Each dataColumn As DataColumn In dataTable.Columns
                Me._columnNameListBeforeConvert.Add(dataColumn.ColumnName)
            Next
            Me.hasTagName = True
        End If

        dataTable.DataSet.DataSetName = Me._dataSetName
        dataTable.TableName = Me._dataTableName
        For Each dataColumn As DataColumn In dataTable.Columns
            ' Captions hold the file-side names. A column with no caption set returns its
            ' ColumnName as Caption, so its name is left unchanged.
            dataColumn.ColumnName = dataColumn.Caption
        Next
    End Sub

    Protected Sub RestoreNameForProgram(ByVal dataTable As DataTable)
        dataTable.DataSet.DataSetName = Me._dataSetNameBeforeConvert
        dataTable.TableName = Me._dataTableNameBeforeConvert
        ' Names are restored by position, so the columns must keep the count and order they had
        ' when the names were captured.
        For i As Integer = 0 To Me._columnNameListBeforeConvert.Count - 1
            dataTable.Columns(i).ColumnName = Me._columnNameListBeforeConvert(i)
        Next
    End Sub

#End Region

#Region "GetCount"
    Friend Overridable Function GetCount() As Integer
        ' This counts matching files in the folder, not rows.
        Return FileUtil.GetFiles(Me._folderPath, Me._fileNameFormat, Me._dataTableName, True).Count
    End Function
#End Region

End Class
