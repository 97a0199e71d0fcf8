Imports System.IO
Imports System.Text
Imports TorneLix.DensoSeikyuAPILibrary.LogicClass

''' <summary>
''' 請求情報CSVと送信パラメータの規則(Shift_JISのみ、事業所番号、請求先都道府県番号、処理対象年月)
''' </summary>
Public Class ClaimCsvRulesTests
    Implements IDisposable

    Private ReadOnly csvPath As String = Path.GetTempFileName()

    Public Sub New()
        ' 無人モードで呼ぶ(エラーがダイアログで止まらないように)
        SilentModeManager.EnableSilentMode("password")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(csvPath)
    End Sub

    <Fact>
    Public Sub OnlyShiftJisFilesPass()
        Const line As String = "1,介護給付費請求書,テスト" & vbCrLf
        File.WriteAllText(csvPath, line, Encoding.GetEncoding("Shift_JIS"))
        Assert.True(CsvUtil.IsShiftJIS(csvPath))
        File.WriteAllText(csvPath, line, New UTF8Encoding(False))
        Assert.False(CsvUtil.IsShiftJIS(csvPath))
    End Sub

    <Fact>
    Public Sub UnclosedQuoteStaysInItsOwnRow()
        File.WriteAllText(csvPath, "1,""a,b" & vbCrLf & "2,c" & vbCrLf, Encoding.GetEncoding("Shift_JIS"))
        Dim rows = CsvUtil.GetCSVFileData(csvPath)
        Assert.Equal({"1", """a,b"}, rows(0))
        Assert.Equal({"2", "c"}, rows(1))
    End Sub

    <Fact>
    Public Sub OfficeNumberMustHaveTenCharacters()
        Dim result = SendShomeiLogic.SendShomeiJoho("12345", "13", csvPath, "user1")
        Assert.Equal("S1DSM3005E", result.messageId)
        Assert.Contains("事業所番号", result.message)
    End Sub

    <Fact>
    Public Sub PrefectureNumberMustBeDigits()
        Dim result = SendShomeiLogic.SendShomeiJoho("1234567890", "1A", csvPath, "user1")
        Assert.Equal("S1DSM3006E", result.messageId)
        Assert.Contains("請求先都道府県番号", result.message)
    End Sub

    <Fact>
    Public Sub ProcessingMonthMustBeYearAndMonth()
        Dim result = ShomeiLogic.GetShomeiStatus("1234567890", "13", Nothing, "202413", "user1")
        Assert.Equal("S1DSM3009E", result.messageId)
        Assert.Contains("処理対象年月", result.message)
    End Sub

End Class
