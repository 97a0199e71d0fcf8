Imports ApiResult = TorneLix.DensoSeikyuAPILibrary.Enum.Result
Imports System.IO
Imports System.Text
Imports TorneLix.DensoSeikyuAPILibrary.LogicClass

''' <summary>
''' 請求情報の送信：請求情報定義による照合チェック、送信クライアントによる署名・送信と到達番号、サーバスタンドイン相手に
''' </summary>
<Collection("ClaimsServer")>
Public Class SendShomeiLogicTests
    Implements IClassFixture(Of SigningCertificateFixture), IDisposable

    Private Const UserId As String = "KJ131234567890"
    Private Const Office As String = "1234567890"
    ''' <summary>
    ''' Reads what the server fixture recorded: the claims table and the stored signature file.
    ''' </summary>
    Private ReadOnly records As ClaimsServer.Records
    ''' <summary>
    ''' A GUID in the name gives each test instance its own CSV, and Dispose deletes it.
    ''' </summary>
    Private ReadOnly csvPath As String = Path.Combine(Path.GetTempPath(), "kyufukanri_" & Guid.NewGuid.ToString("N") & ".csv")

    ''' <summary>
    ''' Asking for the certificate fixture makes xUnit create it first, and with it the signing
    ''' certificate and the client path.
    ''' </summary>
    Public Sub New(ByVal server As ClaimsServerFixture, ByVal certificate As SigningCertificateFixture)
        server.Reset()
        records = New ClaimsServer.Records(server.DataFolder)
        server.Seed("users", {UserId, "pass1", Office})
        Dim definition As String = Path.Combine(server.DataFolder, "files", "api", "SeikyuInfoDefinition.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(definition))
        ' The send checks the CSV against the claim definition the server serves, so a copy is
        ' taken from the repository's stubs under Root.
        File.Copy(Path.Combine(SigningCertificateFixture.Root, "stubs", "ClaimsServer", "files", "api", "SeikyuInfoDefinition.xml"), definition)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(csvPath)
    End Sub

    ''' <summary>給付管理票(データ種別721)：制御レコード、交換情報識別番号8222のデータレコード、エンドレコード</summary>
    Private Sub WriteCsv(ByVal serviceTeikyoNengetsu As String)
        ' Three Shift_JIS records: a control record with data kind 721 and billing month 202405, a
        ' data record with exchange ID 8222 and the service month under test, and an end record.
        File.WriteAllText(csvPath, "1,1,0,3,721,,," & Office & ",13,2,202405,0001" & vbCrLf &
                          "2,2,8222," & serviceTeikyoNengetsu & ",131016," & Office & ",0000012345,15000" & vbCrLf &
                          "3,3" & vbCrLf, Encoding.GetEncoding("Shift_JIS"))
    End Sub

    <Fact>
    Public Sub GoodCsvIsSignedSentAndGivesAnArrivalNumber()
        WriteCsv("202404")
        SilentModeManager.EnableSilentMode("pass1")
        Dim result = SendShomeiLogic.SendShomeiJoho(Office, "13", csvPath, UserId, True)

        Assert.Equal(ApiResult.Success, result.result)
        ' The arrival number is 19 characters, the same length as the numbers seeded in the other
        ' tests.
        Assert.Equal(19, result.totatsuNo.Length)
        Dim claim = records.Read("claims").Single()
        ' The recorded claim holds the billing month of the control record, 202405, not the data
        ' record's service month 202404.
        Assert.Equal({result.totatsuNo, Office, "13", "202405"}, {claim("toutatsuBangou"), claim("jigyoushoBangou"), claim("todouhukenCode"), claim("seikyuuNengetsu")})
        ' A signature certificate stored under the arrival number shows the client signed what was
        ' sent.
        Assert.True(File.Exists(records.PathOf("shinsei", result.totatsuNo, "shomei.cer")))
    End Sub

    <Fact>
    Public Sub CsvBreakingTheDefinitionIsRefusedWithRowAndColumnBeforeSending()
        ' "2024-04" is not a six-digit month, so the definition check is expected to reject it.
        WriteCsv("2024-04")
        SilentModeManager.EnableSilentMode("pass1")
        Dim result = SendShomeiLogic.SendShomeiJoho(Office, "13", csvPath, UserId, True)

        Assert.Equal(ApiResult.Error, result.result)
        Assert.Equal("S1DSM4006E", result.messageId)
        ' Row and column count from 1: the data record is row 2, and the service month is its
        ' fourth field in "2,2,8222,2024-04".
        Assert.Equal({2, 4}, {result.seikyuCheckErrorInfo.rowNo, result.seikyuCheckErrorInfo.columnNo})
        ' No recorded claim shows the check stopped the send before anything reached the server.
        Assert.Empty(records.Read("claims"))
    End Sub

    <Fact>
    Public Sub WrongPasswordEndsAsALoginError()
        WriteCsv("202404")
        SilentModeManager.EnableSilentMode("wrong")
        Dim result = SendShomeiLogic.SendShomeiJoho(Office, "13", csvPath, UserId, True)

        Assert.Equal(ApiResult.Error, result.result)
        Assert.Equal("S1SVM0001E", result.messageId)
        ' A failed login also leaves no claim recorded.
        Assert.Empty(records.Read("claims"))
    End Sub

End Class
