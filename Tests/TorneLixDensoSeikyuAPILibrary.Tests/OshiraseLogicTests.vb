Imports ApiResult = TorneLix.DensoSeikyuAPILibrary.Enum.Result
Imports System.IO
Imports TorneLix.DataSetLibrary
Imports TorneLix.DensoSeikyuAPILibrary.LogicClass

''' <summary>
''' お知らせ(一覧とローカルの保存、既読、添付ファイル)、サーバスタンドイン相手に
''' </summary>
<Collection("ClaimsServer")>
Public Class OshiraseLogicTests

    ''' <summary>
    ''' The user is seeded with two offices, so filtering by office can be seen in the results.
    ''' </summary>
    Private Const UserId As String = "KJ131234567891"
    Private Const Office As String = "1234567890"
    Private Const OtherOffice As String = "2345678901"
    ''' <summary>
    ''' Kept so a test can reseed notices and read the server's records mid-test.
    ''' </summary>
    Private ReadOnly server As ClaimsServerFixture

    Public Sub New(ByVal server As ClaimsServerFixture)
        Me.server = server
        server.Reset()
        ' User record: ID, password, then a comma-separated list holding both office numbers.
        server.Seed("users", {UserId, "pass1", Office & "," & OtherOffice})
        ' Notice 1 is for Office with two attachments, notice 2 for OtherOffice, and notice 3 has
        ' an empty office.
        server.Seed("oshirase",
                    Notice("0000000000000001", Office, "請求期限のお知らせ", "20240401090000", "様式.pdf|記入例.txt"),
                    Notice("0000000000000002", OtherOffice, "返戻のお知らせ", "20240401090000"),
                    Notice("0000000000000003", "", "システム停止のお知らせ", "20240401090000"))
        ' Attachments live in a folder named by the notice number, under the names listed in
        ' notice 1's pipe-separated field.
        Directory.CreateDirectory(Path.Combine(server.DataFolder, "oshirase", "0000000000000001"))
        File.WriteAllText(Path.Combine(server.DataFolder, "oshirase", "0000000000000001", "様式.pdf"), "様式")
        File.WriteAllText(Path.Combine(server.DataFolder, "oshirase", "0000000000000001", "記入例.txt"), "記入例")
        ' 前の実行で残ったこのユーザのローカルの保存と添付ファイルを消す
        File.Delete(String.Format(ConstPath.GCstrOshiraseFile, UserId))
        File.Delete(String.Format(ConstPath.GCstrOshiraseInfoFile, UserId))
        Dim tenpu As String = String.Format(ConstPath.GCstrOshiraseTenpuFileRootFolder, "0000000000000001")
        If Directory.Exists(tenpu) Then Directory.Delete(tenpu, True)
        ' Each test enables silent mode again before every further logic call, not only here.
        SilentModeManager.EnableSilentMode("pass1")
    End Sub

    ''' <summary>
    ''' Builds one notice record in the field order of the fixture's "oshirase" table. The display
    ''' window runs from seven days before today to 30 days after, so the notice is current whatever
    ''' day the tests run. The time is used for two fields, and the attachment list comes last.
    ''' </summary>
    Private Shared Function Notice(ByVal no As String, ByVal office As String, ByVal title As String, ByVal time As String,
                                   Optional ByVal attachments As String = "") As String()
        Return {no, office, title, title & "の本文", Date.Today.AddDays(-7).ToString("yyyyMMdd"), Date.Today.AddDays(30).ToString("yyyyMMdd"),
                time, time, "01", "お知らせ", "請求", "1", "0", "01", attachments}
    End Function

    ''' <summary>
    ''' Sorted so the asserts do not depend on the order the list comes back in.
    ''' </summary>
    Private Shared Function Numbers(ByVal result As ResultClass.OshiraseInfoResult) As IEnumerable(Of String)
        Return result.oshiraseInfoList.Select(Function(n) n.oshiraseNo).OrderBy(Function(n) n)
    End Function

    <Fact>
    Public Sub NoticesAreMergedIntoTheStoreAndFilteredByOffice()
        ' Filtering by Office and prefecture "13" leaves only notice 1: notice 2 belongs to
        ' OtherOffice and notice 3, with no office, is dropped too.
        Dim first = OshiraseLogic.GetOshiraseJohoIchiran(Office, "13", UserId)
        Assert.Equal(ApiResult.Success, first.result)
        Assert.Equal({"0000000000000001"}, Numbers(first))
        ' Attachment names come back in their order in the pipe-separated field.
        Assert.Equal({"様式.pdf", "記入例.txt"}, first.oshiraseInfoList(0).tempFileInfoList.Select(Function(t) t.fileName))

        ' サーバでお知らせ1が更新され、お知らせ3が載らなくなっても、ローカルに保存した分と合わせて返る
        server.Seed("oshirase",
                    Notice("0000000000000001", Office, "請求期限の変更", "20240402090000"),
                    Notice("0000000000000002", OtherOffice, "返戻のお知らせ", "20240401090000"))
        SilentModeManager.EnableSilentMode("pass1")
        ' With Nothing for office and prefecture nothing is filtered out, and notice 3 can only
        ' come from the store written by the first call.
        Dim all = OshiraseLogic.GetOshiraseJohoIchiran(Nothing, Nothing, UserId)
        Assert.Equal(ApiResult.Success, all.result)
        Assert.Equal({"0000000000000001", "0000000000000002", "0000000000000003"}, Numbers(all))
        Assert.Equal("請求期限の変更", all.oshiraseInfoList.Single(Function(n) n.oshiraseNo = "0000000000000001").title)
    End Sub

    <Fact>
    Public Sub NoticesWithUserCodeOneAreAllKeptWhenFetchedAgain()
        ' ユーザコード"1"のお知らせは取得のたびに入れ替わる。2件とも残ること
        server.Seed("oshirase",
                    Notice("0000000000000004", Office, "未取得の通知文書があります", "20240401090000").Append("1").ToArray(),
                    Notice("0000000000000005", Office, "未取得の通知文書があります", "20240401090000").Append("1").ToArray())
        ' The appended sixteenth field is the user code; this first fetch stores notices 4 and 5
        ' locally.
        OshiraseLogic.GetOshiraseJohoIchiran(Nothing, Nothing, UserId)
        SilentModeManager.EnableSilentMode("pass1")
        ' The same two are fetched again; the exact list asserted below fails if the merge drops
        ' or duplicates either.
        Dim again = OshiraseLogic.GetOshiraseJohoIchiran(Nothing, Nothing, UserId)

        Assert.Equal(ApiResult.Success, again.result)
        Assert.Equal({"0000000000000004", "0000000000000005"}, Numbers(again))
    End Sub

    <Fact>
    Public Sub ReadMarkOfTwoNoticesReachesTheServerAndTheStore()
        ' Fills the local store first, so the read mark has rows to update.
        OshiraseLogic.GetOshiraseJohoIchiran(Nothing, Nothing, UserId)
        SilentModeManager.EnableSilentMode("pass1")
        ' Marks notices 1 and 3; notice 2 stays unread.
        Dim result = OshiraseLogic.UpdateOshiraseKidokuJoho(New List(Of String) From {"0000000000000001", "0000000000000003"}, UserId)

        Assert.Equal(ApiResult.Success, result.result)
        ' Each server kidoku record pairs a notice with its display time, here the seeded
        ' 20240401090000.
        Assert.Equal({"0000000000000001:20240401090000", "0000000000000003:20240401090000"},
                     New ClaimsServer.Records(server.DataFolder).Read("kidoku").Select(Function(k) k("oshiraseBangou") & ":" & k("hyoujiYouShiteiNichiji")))
        Dim stored As New TransactionDataSet
        Call New OshiraseDataTableAdapter().FillByUserId(stored.OshiraseJoho, UserId)
        ' Sorted by number the flags are "1","0","1": notices 1 and 3 read, notice 2 still "0".
        Assert.Equal({"1", "0", "1"}, stored.OshiraseJoho.OrderBy(Function(n) n.OshiraseNo).Select(Function(n) n.KidokuFlag))
    End Sub

    <Fact>
    Public Sub AttachmentIsDownloadedAndKeptInItsFolder()
        OshiraseLogic.GetOshiraseJohoIchiran(Nothing, Nothing, UserId)
        SilentModeManager.EnableSilentMode("pass1")
        ' Index 2 counts from 1 and picks 記入例.txt, the second entry of "様式.pdf|記入例.txt".
        Dim result = OshiraseLogic.GetOshiraseTempFile("0000000000000001", 2, UserId)

        Assert.Equal(ApiResult.Success, result.result)
        Assert.Equal("記入例", New StreamReader(result.tempFile).ReadToEnd())
        ' The kept copy's path is formatted from notice number, notice time, index and file name.
        Assert.True(File.Exists(String.Format(ConstPath.GCstrOshiraseTenpuFile, "0000000000000001", "20240401090000", "2", "記入例.txt")))
    End Sub

End Class
