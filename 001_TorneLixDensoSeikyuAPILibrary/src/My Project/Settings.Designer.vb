Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' ライブラリの設定(Settings.settings)。アプリケーションスコープの設定は、ホストプログラムの構成ファイルの
    ''' applicationSettings/TorneLix.DensoSeikyuAPILibrary.My.MySettings で変更できる。
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' 電子請求受付システムのURL
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSetting(),
         Global.System.Configuration.DefaultSettingValue("http://127.0.0.1:8765/")>
        Public ReadOnly Property ServerURL() As String
            Get
                Return CType(Me("ServerURL"), String)
            End Get
        End Property

    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.TorneLix.DensoSeikyuAPILibrary.My.MySettings
            Get
                Return Global.TorneLix.DensoSeikyuAPILibrary.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
