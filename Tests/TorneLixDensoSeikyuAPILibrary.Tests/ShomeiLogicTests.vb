Imports ApiResult = TorneLix.DensoSeikyuAPILibrary.Enum.Result
Imports System.IO
Imports System.IO.Compression
Imports TorneLix.DensoSeikyuAPILibrary.LogicClass

''' <summary>
''' 送信結果(状態一覧、取消依頼、取消結果、受付点検結果)とサーバとの通信の失敗、サーバスタンドイン相手に
''' </summary>
<Collection("ClaimsServer")>
Public Class ShomeiLogicTests

    Private Const UserId As String = "KJ131234567890"
    Private Const Office As String = "1234567890"
    Private ReadOnly server As ClaimsServerFixture

    Public Sub New(ByVal server As ClaimsServerFixture)
        Me.server = server
        server.Reset()
        server.Seed("users", {UserId, "pass1", Office})
        ' Two claims in 202405, one arrived and one with an arrival error and form error fields,
        ' plus one in 202406 with an inspection result.
        server.Seed("claims",
                    Claim("2024050112000000001", "202405", "5C01", "到達"),
                    Claim("2024050112000000002", "202405", "5C11", "到達エラー", "S1ERR0001E", "様式エラー"),
                    Claim("2024060112000000001", "202406", "5C04", "受付点検済", tenkenKekka:="zip"))
        SilentModeManager.EnableSilentMode("pass1")
    End Sub

    ''' <summary>
    ''' Record layout of the fixture's claims table. It holds the arrival number, office, prefecture
    ''' "13", month, and status code and name, then the error fields. Next come the number's first
    ''' 14 characters, for example "20240501120000" from "2024050112000000001", and the inspection
    ''' marker.
    ''' </summary>
    Private Shared Function Claim(ByVal no As String, ByVal month As String, ByVal status As String, ByVal statusName As String,
                                  Optional ByVal errorId As String = "", Optional ByVal errorMessage As String = "",
                                  Optional ByVal tenkenKekka As String = "") As String()
        Return {no, Office, "13", month, status, statusName, "0", "-", errorId, errorMessage, no.Substring(0, 14), tenkenKekka}
    End Function

    <Fact>
    Public Sub StatusListHoldsTheClaimsOfTheMonth()
        ' Nothing for the number list and month 202405 select by month only, so the 202406 claim
        ' is left out.
        Dim result = ShomeiLogic.GetShomeiStatus(Office, "13", Nothing, "202405", UserId)

        Assert.Equal(ApiResult.Success, result.result)
        Assert.Equal({"2024050112000000001", "2024050112000000002"}, result.seikyuInfoList.Select(Function(s) s.totatsuNo))
        Assert.Equal("到達エラー", result.seikyuInfoList(1).kihonStatusName)
        Assert.Equal("S1ERR0001E", result.seikyuInfoList(1).formErrorMessageId)
        ' A claim seeded with an empty error ID comes back with Nothing rather than "".
        Assert.Null(result.seikyuInfoList(0).formErrorMessageId)
    End Sub

    <Fact>
    Public Sub CancelChangesTheStatusAndRecordsTheResult()
        ' The cancel request gets its own 19-character arrival number, which the result lookup
        ' below must return.
        Dim cancel = ShomeiLogic.CancelShomeiSoshin("2024050112000000001", UserId, True)
        Assert.Equal(ApiResult.Success, cancel.result)
        Assert.Equal(19, cancel.totatsuNo.Length)

        SilentModeManager.EnableSilentMode("pass1")
        ' Selecting by number alone, the claim's status is expected to have moved from the seeded
        ' 5C01 to 5C06.
        Dim status = ShomeiLogic.GetShomeiStatus(Office, "13", New List(Of String) From {"2024050112000000001"}, Nothing, UserId)
        Assert.Equal("5C06", status.seikyuInfoList.Single().kihonStatusCode)

        SilentModeManager.EnableSilentMode("pass1")
        ' The result is looked up by the original claim's number, but it carries the cancel's own
        ' number, both as a field and inside the result stream.
        Dim kekka = ShomeiLogic.GetShomeiSoshinTorikeshiKekka("2024050112000000001", Nothing, UserId, True)
        Assert.Equal(ApiResult.Success, kekka.result)
        Dim info = kekka.torikeshiKekkaInfoList.Single()
        Assert.Equal(cancel.totatsuNo, info.torikeshiTotatsuNo)
        Assert.True(info.torikeshiKekkaFlag)
        Assert.Contains(cancel.totatsuNo, New StreamReader(info.torikeshiKekka).ReadToEnd())
    End Sub

    <Fact>
    Public Sub CancelOfAClaimInAnotherStateIsRefused()
        ' Claim 2 is in status 5C11; the refusal S1SVM0005E carries that status name in its
        ' message.
        Dim result = ShomeiLogic.CancelShomeiSoshin("2024050112000000002", UserId, True)

        Assert.Equal(ApiResult.Error, result.result)
        Assert.Equal("S1SVM0005E", result.messageId)
        Assert.Contains("到達エラー", result.message)
    End Sub

    <Fact>
    Public Sub InspectionResultIsAZipOfTheClaimRecord()
        ' Only the 202406 claim was seeded with an inspection result.
        Dim result = ShomeiLogic.GetShomeiSoshinTenkenKekka("2024060112000000001", UserId, True)

        Assert.Equal(ApiResult.Success, result.result)
        ' The file name is the arrival number plus ".zip".
        Assert.Equal("2024060112000000001.zip", result.tenkenKekkaFileName)
        Using zip As New ZipArchive(result.tenkenKekka)
            ' TransmitInfo.txt in the zip holds the claim's status as XML, here the seeded 5C04.
            Dim info As String = New StreamReader(zip.GetEntry("TransmitInfo.txt").Open()).ReadToEnd()
            Assert.Contains("<kihonStatusCode>5C04</kihonStatusCode>", info)
        End Using
    End Sub

    <Fact>
    Public Sub WrongPasswordIsALoginErrorWithNothingListed()
        ' Replaces the password set by the constructor for this one call.
        SilentModeManager.EnableSilentMode("wrong")
        Dim result = ShomeiLogic.GetShomeiStatus(Office, "13", Nothing, "202405", UserId)

        Assert.Equal(ApiResult.Error, result.result)
        Assert.Equal("S1SVM0001E", result.messageId)
        ' On a login failure the list stays Nothing, not empty.
        Assert.Null(result.seikyuInfoList)
    End Sub

    <Fact>
    Public Sub HttpErrorOfTheServerEndsInItsMessage()
        ' An empty file named maintenance in the data folder is expected to turn the request into
        ' an HTTP error whose status, 503, appears in the message.
        File.WriteAllText(Path.Combine(server.DataFolder, "maintenance"), "")
        Dim result = ShomeiLogic.GetShomeiStatus(Office, "13", Nothing, "202405", UserId)

        Assert.Equal(ApiResult.Error, result.result)
        Assert.Equal("S1DSM2002E", result.messageId)
        Assert.Contains("503", result.message)
    End Sub

End Class
