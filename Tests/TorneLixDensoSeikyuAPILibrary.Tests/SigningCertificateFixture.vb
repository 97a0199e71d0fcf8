Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.Win32

''' <summary>
''' 送信クライアントで署名するための準備：openssl で作った証明書(秘密鍵付き)を CurrentUser の My ストアに置き、
''' レジストリの S1CLOfficeClient\Path をこのリポジトリの bin の送信クライアントにする。証明書は終わりに取り除く。
''' </summary>
Public Class SigningCertificateFixture
    Implements IDisposable

    ''' <summary>リポジトリのルート(テストは Tests/*/bin/Debug/ で動く)</summary>
    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))

    ''' <summary>
    ''' Loaded from cert.pem without its key; its thumbprint finds the store copy, and Dispose
    ''' removes it.
    ''' </summary>
    Private ReadOnly certificate As X509Certificate2

    Public Sub New()
        ' A fresh temporary folder per run keeps the key files of different runs apart.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "SigningCertificate_" & Guid.NewGuid.ToString("N"))).FullName
        ' Mono keeps no usable private key for a key whose private exponent is a byte shorter than its
        ' modulus (about one key in a hundred): such a certificate is taken out again and another made.
        Do
            ' Self-signed 2048-bit RSA certificate with an unencrypted key, valid for 30 days.
            Run(folder, "openssl", "req -x509 -newkey rsa:2048 -nodes -days 30 -subj /CN=KaigoTaro -keyout key.pem -out cert.pem")
            ' The PKCS#12 password "test" must match the -p test given to both certmgr calls.
            Run(folder, "openssl", "pkcs12 -export -in cert.pem -inkey key.pem -out cert.p12 -passout pass:test -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1")
            Run(folder, "certmgr", "-add -c -p test My cert.p12")
            Run(folder, "certmgr", "-importKey -c -p test My cert.p12")
            certificate = New X509Certificate2(Path.Combine(folder, "cert.pem"))
            Using store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
                store.Open(OpenFlags.ReadWrite)
                ' Stops only when a store copy with this thumbprint has a private key; otherwise
                ' that copy is removed and a new key is made, with no limit on retries.
                If store.Certificates.Find(X509FindType.FindByThumbprint, certificate.Thumbprint, False).Cast(Of X509Certificate2)().Any(Function(c) c.HasPrivateKey) Then Exit Do
                store.Remove(certificate)
            End Using
        Loop
        ' The key files are no longer needed once the store holds the certificate.
        Directory.Delete(folder, True)
        ' Writes under HKEY_LOCAL_MACHINE, which needs write rights to that hive.
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\kaigo\eSeikyuClient\S1CLOfficeClient")
            key.SetValue("Path", Path.Combine(Root, "bin", "S1CLOfficeClient.exe"))
        End Using
    End Sub

    ''' <summary>
    ''' Runs a tool in the folder and waits for it; standard output is read to its end before
    ''' WaitForExit, so a full output pipe cannot hold the tool up.
    ''' </summary>
    Private Shared Sub Run(ByVal folder As String, ByVal command As String, ByVal arguments As String)
        Using tool As Process = Process.Start(New ProcessStartInfo(command, arguments) With {.WorkingDirectory = folder, .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            tool.StandardOutput.ReadToEnd()
            tool.WaitForExit()
        End Using
    End Sub

    ''' <summary>
    ''' Removes only the certificate of the last loop pass; the registry value is left in place.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Using store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
            store.Open(OpenFlags.ReadWrite)
            store.Remove(certificate)
        End Using
    End Sub

End Class
