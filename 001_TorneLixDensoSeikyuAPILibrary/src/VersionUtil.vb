''' <summary>
''' バージョン関連のユーティリティ機能を備えたクラス
''' </summary>
Friend Class VersionUtil
    ''' <summary>
    ''' The private constructor prevents instances; callers use only the shared members.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' DSWorksバージョン取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDSVersion() As String
        Dim strDllRegistryPath As String = "SOFTWARE\介護保険\伝送請求APIライブラリ\DllPath"
        Dim strDSVr As String = String.Empty
        Try
            ' Any failure to read the registry value, including a missing key, yields an empty
            ' string rather than an exception.
            strDSVr = RegistryUtil.GetValue(strDllRegistryPath, "Version")
        Catch ex As Exception
            strDSVr = String.Empty
        End Try
        Return strDSVr
    End Function
    ''' <summary>
    ''' インストーラーバージョン取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDSInstallerVersion() As String
        Dim strDllRegistryPath As String = "SOFTWARE\介護保険\伝送請求APIライブラリ"
        Dim strDSVr As String = String.Empty
        Try
            ' Reads the same "Version" value, but from the parent key rather than the DllPath
            ' subkey.
            strDSVr = RegistryUtil.GetValue(strDllRegistryPath, "Version")
        Catch ex As Exception
            strDSVr = String.Empty
        End Try
        Return strDSVr
    End Function

End Class
