Imports Microsoft.Win32

Friend NotInheritable Class RegistryUtil

    ''' <summary>
    ''' These key paths are relative to HKEY_LOCAL_MACHINE, where GetValue opens them read-only.
    ''' </summary>
    Friend Const GCstrKeyDSTop As String = "SOFTWARE\介護保険\伝送請求APIライブラリ"
    Friend Const GCstrKeyDS As String = "SOFTWARE\介護保険\伝送請求APIライブラリ\DllPath"
    Friend Const GCstrValueNameVersion As String = "Version"

    'eセっきゅんクライアント
    Friend Const GCstrKeyS1CLOfficeClient As String = "SOFTWARE\kaigo\eSeikyuClient\S1CLOfficeClient"
    Friend Const GCstrKeyS1CLOfficeDCPS As String = "SOFTWARE\kaigo\eSeikyuClient\S1CLOfficeDCPS"
    Friend Const GCstrValueNamePath As String = "Path"

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns the named value as a string, or Nothing when the key or the value is missing.
    ''' </summary>
    Friend Shared Function GetValue(ByVal astrKey As String, ByVal strValueName As String) As String

        Dim strRet As String

        Dim regkey As RegistryKey = Nothing
        Try
            regkey = Registry.LocalMachine.OpenSubKey(astrKey)
            If regkey IsNot Nothing Then strRet = CStr(regkey.GetValue(strValueName))
        Catch ex As Exception
            Throw ex
        Finally
            Try
                ' When the key was not found, regkey is Nothing; the exception Close then raises
                ' is swallowed here, so a missing key still returns Nothing.
                regkey.Close()
            Catch ex As Exception
            End Try

        End Try

        Return strRet
    End Function

End Class
