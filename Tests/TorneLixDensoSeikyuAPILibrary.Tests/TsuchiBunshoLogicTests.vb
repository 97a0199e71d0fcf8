Imports ApiResult = TorneLix.DensoSeikyuAPILibrary.Enum.Result
Imports System.IO
Imports System.IO.Compression
Imports TorneLix.DensoSeikyuAPILibrary.LogicClass

''' <summary>
''' 通知文書の一覧とダウンロード、サーバスタンドイン相手に
''' </summary>
<Collection("ClaimsServer")>
Public Class TsuchiBunshoLogicTests

    Private Const UserId As String = "KJ131234567890"
    Private Const Office As String = "1234567890"

    Public Sub New(ByVal server As ClaimsServerFixture)
        server.Reset()
        server.Seed("users", {UserId, "pass1", Office})
        ' Two documents in 202405 and one in 202406, each naming a .kcps file; the sixth field is
        ' the issue time and the eighth the receipt status, seeded "0".
        server.Seed("tsuuchi",
                    {"20240510000000000001", Office, "202405", "支払決定額通知書", "通知", "20240510090000", "a.kcps", "0", ""},
                    {"20240510000000000002", Office, "202405", "返戻一覧表", "通知", "20240510090000", "b.kcps", "0", ""},
                    {"20240610000000000001", Office, "202406", "支払決定額通知書", "通知", "20240610090000", "c.kcps", "0", ""})
        Directory.CreateDirectory(Path.Combine(server.DataFolder, "tsuuchi"))
        ' Each file holds its own base name, so a download can be matched to its record.
        For Each name In {"a", "b", "c"}
            File.WriteAllText(Path.Combine(server.DataFolder, "tsuuchi", name & ".kcps"), name)
        Next
        SilentModeManager.EnableSilentMode("pass1")
    End Sub

    <Fact>
    Public Sub ListHoldsTheDocumentsOfTheMonth()
        ' Month 202405 with no number list gives the first two documents; the June one is left
        ' out.
        Dim result = TsuchiBunshoLogic.GetTsuchiBunshoIchiran(Office, "13", Nothing, "202405", UserId)

        Assert.Equal(ApiResult.Success, result.result)
        Assert.Equal({"20240510000000000001", "20240510000000000002"}, result.tsuchiBunshoInfoList.Select(Function(d) d.tsuchiBunshoNo))
        Assert.Equal("返戻一覧表", result.tsuchiBunshoInfoList(1).tsuchiBunshoName)
        ' The sixth field's yyyyMMddHHmmss string is parsed into the Date asserted.
        Assert.Equal(New Date(2024, 5, 10, 9, 0, 0), result.tsuchiBunshoInfoList(0).shokuinHakkoNichiji)
    End Sub

    <Fact>
    Public Sub TwoDocumentsComeInOneZipAndAreThenReceived()
        ' Two documents asked for together come back as one zip stream, each under its server file
        ' name.
        Dim result = TsuchiBunshoLogic.GetTsuchiBunshoFile(Office, "13", New List(Of String) From {"20240510000000000001", "20240510000000000002"}, UserId)

        Assert.Equal(ApiResult.Success, result.result)
        Using zip As New ZipArchive(result.tsuchiBunshoFile)
            Assert.Equal({"a.kcps", "b.kcps"}, zip.Entries.Select(Function(e) e.FullName).OrderBy(Function(n) n))
        End Using

        SilentModeManager.EnableSilentMode("pass1")
        Dim list = TsuchiBunshoLogic.GetTsuchiBunshoIchiran(Office, "13", Nothing, "202405", UserId)
        ' After the download each listed document's receipt status is "1" instead of the seeded
        ' "0".
        Assert.All(list.tsuchiBunshoInfoList, Sub(d) Assert.Equal("1", d.juryoKakuninStatusCode))
    End Sub

End Class
