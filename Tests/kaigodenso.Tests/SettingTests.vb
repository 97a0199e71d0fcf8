Imports System.IO

Public Class SettingTests
    <Fact>
    Public Sub SettingsComeFromTheCurrentFolderElseFromBesideTheProgram()
        ' The copy in the work folder takes precedence; it is deleted first so this read must fall
        ' back to the file beside the program.
        Dim localSetting As String = IO.Path.Combine(WorkFolder.Path, XMLRead.SETTING_FILE_NAME)
        File.Delete(localSetting)
        ' The file shipped beside the program.
        Dim shipped As PropetySetting = XMLRead.readSettingXML()
        ' 3 and True are the values in the shipped file.
        Assert.Equal(3, shipped.YearCmb)
        Assert.True(shipped.TsuchiBunshoTab)

        ' A local file with just these two elements overrides both values.
        File.WriteAllText(localSetting, "<Setting><YearCmb>5</YearCmb><TsuchiBunshoTab>False</TsuchiBunshoTab></Setting>")
        Dim local As PropetySetting = XMLRead.readSettingXML()
        Assert.Equal(5, local.YearCmb)
        Assert.False(local.TsuchiBunshoTab)
        ' Removed so that later reads fall back to the shipped file again.
        File.Delete(localSetting)
    End Sub
End Class
