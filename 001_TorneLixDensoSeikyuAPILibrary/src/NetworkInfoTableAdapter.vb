' Loads network settings from an encrypted XML file into a SettingDataSet.NetworkInfoDataTable.
' The constructor gives the base class its folder, file name and the data set and table names that
' the file uses. Fill reads ConstPath.GCstrNetworkInfoFile directly, and wraps the read in the
' base rename and restore pair so the file's element names line up with the columns.
Imports System.ComponentModel
Imports TorneLix.DataSetLibrary

#Region "ネットワーク情報"
<System.ComponentModel.ToolboxItem(True)> _
<System.ComponentModel.DataObject(True)> _
Friend Class NetworkInfoTableAdapter
    Inherits TableAdapterBase

#Region "デザイナ"
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New runs this class's parameterless constructor, which sets the path and name
        ' fields, before the component is added to the container.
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

        ' These fields feed the base members: GetCount and ValidatePath use the folder and file
        ' pattern, and ConvertNameForXmlFile uses the data set and table names.
        Me._fileNameFormat = ConstPath.GCstrNetworkInfoFileName
        Me._folderPath = ConstPath.GCstrSettingDataFolder
        Me._dataSetName = "設定情報"
        Me._dataTableName = "ネットワーク情報"
    End Sub
#End Region

    <System.ComponentModel.DataObjectMethod(System.ComponentModel.DataObjectMethodType.Fill, True)> _
    Friend Overridable Function Fill(ByVal dataTable As SettingDataSet.NetworkInfoDataTable) As Integer
        Dim returnValue As Integer
        If MyBase.ClearBeforeFill = True Then
            dataTable.Clear()
        End If

        ' When the file is absent, nothing is read and the returned count reflects only the rows
        ' already in the table.
        If FileUtil.FileExists(ConstPath.GCstrNetworkInfoFile, "情報") = True Then
            Try
                ' The Finally block restores the program-side names even if the read throws, so
                ' code that uses the columns by name keeps working.
                MyBase.ConvertNameForXmlFile(dataTable)
                XmlUtil.ReadXmlEnc(ConstPath.GCstrNetworkInfoFile, dataTable)
            Finally
                MyBase.RestoreNameForProgram(dataTable)
            End Try
        End If

        ' When ClearBeforeFill is False, this count includes rows that were present before the
        ' call.
        returnValue = dataTable.Rows.Count
        Return returnValue
    End Function

    Friend Function ExistsNetworkInfo() As Boolean
        Return FileUtil.FileExists(ConstPath.GCstrNetworkInfoFile, "情報")
    End Function

End Class
#End Region
