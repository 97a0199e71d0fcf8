Imports ApiResult = TorneLix.DensoSeikyuAPILibrary.Enum.Result
Imports System.IO
Imports TorneLix.DensoSeikyuAPILibrary.LogicClass

''' <summary>
''' ログインなしのダウンロード(マニュアル一覧、マニュアル、更新ファイル)、サーバスタンドイン相手に
''' </summary>
<Collection("ClaimsServer")>
Public Class FileDownloadTests

    ''' <summary>
    ''' Path of the manual the server fixture serves; the cache test rewrites this file to make the
    ''' server's copy change.
    ''' </summary>
    Private ReadOnly served As String
    ''' <summary>
    ''' Write time stamped on the served manual; the list test expects it back as updateDate, and
    ''' the cache test moves it a day on.
    ''' </summary>
    Private ReadOnly published As New Date(2024, 4, 1, 10, 0, 0)

    ''' <summary>
    ''' xUnit builds a new instance per test, so each test starts from server.Reset() with one
    ''' manual and one update zip served.
    ''' </summary>
    Public Sub New(ByVal server As ClaimsServerFixture)
        server.Reset()
        Directory.CreateDirectory(Path.Combine(server.DataFolder, "files", "manual"))
        Directory.CreateDirectory(Path.Combine(server.DataFolder, "files", "client"))
        served = Path.Combine(server.DataFolder, "files", "manual", "M0001_操作マニュアル.pdf")
        File.WriteAllText(served, "v1")
        ' Set after writing, since WriteAllText leaves the current time on the file.
        File.SetLastWriteTime(served, published)
        File.WriteAllText(Path.Combine(server.DataFolder, "files", "client", "S1CLOfficeClient_Update.zip"), "update")
        ' 前の実行でキャッシュしたマニュアルを消す
        For Each cached In Directory.GetFiles(Directory.CreateDirectory(ConstPath.GCstrManualFolder).FullName, "M0001*")
            File.Delete(cached)
        Next
    End Sub

    ''' <summary>
    ''' Reads a returned stream to its end as text, to compare with the strings written here.
    ''' </summary>
    Private Shared Function Content(ByVal stream As Stream) As String
        Return New StreamReader(stream).ReadToEnd()
    End Function

    <Fact>
    Public Sub ManualListNamesTheServersManuals()
        Dim result = ManualLogic.GetManualInfo()

        Assert.Equal(ApiResult.Success, result.result)
        Dim manual = result.manualInfoList.Single()
        Assert.Equal("M0001", manual.manualId)
        Assert.Equal("操作マニュアル", manual.manualName)
        Assert.Equal(published, manual.updateDate)
        ' The served file holds "v1", two bytes, so fileSize is its length in bytes.
        Assert.Equal(2, manual.fileSize)
    End Sub

    <Fact>
    Public Sub ManualIsServedFromTheCacheUntilTheServersCopyIsNewer()
        ' No cached copy exists, because the constructor deleted it, so this call downloads "v1".
        Dim first = ManualLogic.GetManualFile("M0001")
        Assert.Equal(ApiResult.Success, first.result)
        Assert.Equal("操作マニュアル.pdf", first.manualInfo.fileName)
        Assert.Equal("v1", Content(first.manualInfo.file))

        ' The content changes but the write time is reset to the same stamp, so the server's copy
        ' is not newer and "v1" is still expected.
        File.WriteAllText(served, "v2")
        File.SetLastWriteTime(served, published)
        Dim cached = ManualLogic.GetManualFile("M0001")
        Assert.Equal(ApiResult.Success, cached.result)
        Assert.Equal("v1", Content(cached.manualInfo.file))

        ' One day later than the cached updateDate, so the next call must download again and
        ' return "v2" with the new date.
        File.SetLastWriteTime(served, published.AddDays(1))
        Dim newer = ManualLogic.GetManualFile("M0001")
        Assert.Equal("v2", Content(newer.manualInfo.file))
        Assert.Equal(published.AddDays(1), newer.manualInfo.updateDate)
    End Sub

    <Fact>
    Public Sub UpdateFileIsDownloadedWithoutALogin()
        ' 利用者もサイレントモードのパスワードもない
        Dim result = FileDownloadLogic.GetKoshinFile("S1CLOfficeClient_Update.zip")

        Assert.Equal(ApiResult.Success, result.result)
        Assert.Equal("update", Content(result.file))
    End Sub

End Class
