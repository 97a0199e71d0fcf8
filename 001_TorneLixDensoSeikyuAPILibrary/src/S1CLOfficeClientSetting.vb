' Loads signing-tool settings from app.config under roaming application data into a dictionary,
' first creating the folder and a template config when missing.
Imports System.Text

Friend Class S1CLOfficeClientSetting
    Friend Sub New()
        Dim S1CLdir = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "S1CLOfficeClient", "kaigo")
        If Not IO.Directory.Exists(S1CLdir) Then
            Call FileUtil.CreateFolder(S1CLdir, "署名ツールディレクトリ")
        End If

        Dim S1CLConfig = IO.Path.Combine(S1CLdir, "app.config")
        ' An existing config is left untouched, and only a missing one gets the UTF-8 template.
        If Not IO.File.Exists(S1CLConfig) Then
            System.IO.File.WriteAllText(S1CLConfig, My.Resources.S1CLCMSettingsTemplate, Encoding.UTF8)
        End If

        settingDictionary = XmlUtil.ReadXml(S1CLConfig)
    End Sub

    Friend Property settingDictionary As New Dictionary(Of String, String)

End Class
