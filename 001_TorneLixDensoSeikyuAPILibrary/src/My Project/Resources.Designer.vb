Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' ライブラリのリソース(Resources.resx)
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("TorneLix.DensoSeikyuAPILibrary.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' 署名ツール(送信クライアント)の既定の構成ファイル app.config
        ''' </summary>
        Friend ReadOnly Property S1CLCMSettingsTemplate() As String
            Get
                Return ResourceManager.GetString("S1CLCMSettingsTemplate")
            End Get
        End Property

        ''' <summary>
        ''' 代理操作用の情報ファイルの書式({0}=ユーザID, {1}=パスワード)
        ''' </summary>
        Friend ReadOnly Property ProxyInfo() As String
            Get
                Return ResourceManager.GetString("ProxyInfo")
            End Get
        End Property

    End Module

End Namespace
