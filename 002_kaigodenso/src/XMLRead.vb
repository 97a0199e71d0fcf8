Imports System.IO
Imports System.Xml

Public Class XMLRead
    Public Const SETTING_FILE_NAME As String = "Setting.xml"

    ''' <summary>
    ''' Reads Setting.xml from the current folder, like drasatra.db and transform.xslt, or else the
    ''' copy shipped beside the program.
    ''' </summary>
    Public Shared Function readSettingXML() As PropetySetting
        Dim settingPath As String = SETTING_FILE_NAME
        If Not File.Exists(settingPath) Then
            settingPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, SETTING_FILE_NAME)
        End If
        MyLogger.Info("[設定ファイル] " & Path.GetFullPath(settingPath))

        Dim xmldoc As New XmlDocument
        xmldoc.Load(settingPath)
        Dim setting As New PropetySetting
        setting.YearCmb = CInt(xmldoc.DocumentElement.SelectSingleNode("YearCmb").InnerText)
        setting.TsuchiBunshoTab = CBool(xmldoc.DocumentElement.SelectSingleNode("TsuchiBunshoTab").InnerText)
        Return setting
    End Function
End Class
