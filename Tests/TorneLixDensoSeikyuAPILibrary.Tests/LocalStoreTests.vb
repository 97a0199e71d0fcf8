Imports System.IO
Imports System.Text
Imports TorneLix.DataSetLibrary

''' <summary>
''' ローカルの保存ファイル(お知らせ情報、お知らせ取得情報、請求情報定義)
''' </summary>
Public Class LocalStoreTests

    <Fact>
    Public Sub NoticesWrittenByTheAdapterAreReadBackForTheirUserOnly()
        ' Rows are written from one data set and read into a fresh one, so the read-back shares no
        ' rows with what was written.
        Dim stored As New TransactionDataSet
        Dim row = stored.OshiraseJoho.NewOshiraseJohoRow()
        row.OshiraseNo = "0000000000000001"
        row.Title = "システム停止のお知らせ"
        row.KidokuFlag = "0"
        stored.OshiraseJoho.AddOshiraseJohoRow(row)
        Dim adapter As New OshiraseDataTableAdapter
        ' Update takes the owner's user ID, and the reads below rely on it to keep one user's
        ' notices apart from another's.
        adapter.Update(stored.OshiraseJoho, "user1")

        Dim read As New TransactionDataSet
        ' FillByUserId returns the number of rows filled: 1 for the owner.
        Assert.Equal(1, adapter.FillByUserId(read.OshiraseJoho, "user1"))
        Assert.Equal("システム停止のお知らせ", read.OshiraseJoho(0).Title)
        Assert.Equal("0000000000000001", read.OshiraseJoho(0).OshiraseNo)
        ' Another user gets 0 rows from the same store.
        Assert.Equal(0, adapter.FillByUserId(read.OshiraseJoho, "user2"))
        ' The per-user file, named by formatting GCstrOshiraseFile with the user ID, must not hold
        ' the title's characters as readable text.
        Assert.DoesNotContain("お知らせ", File.ReadAllText(String.Format(ConstPath.GCstrOshiraseFile, "user1")))
    End Sub

    <Fact>
    Public Sub FetchTimeIsKeptPerUser()
        Dim stored As New TransactionDataSet
        Dim row = stored.OshiraseShutokuJoho.NewOshiraseShutokuJohoRow()
        row.userID = "user3"
        ' The fetch time is a 14-digit text value and comes back as the same string.
        row.OshiraseShutokuNichiji = "20240401120000"
        stored.OshiraseShutokuJoho.AddOshiraseShutokuJohoRow(row)
        Dim adapter As New OshiraseShutokuTableAdapter
        adapter.Update(stored.OshiraseShutokuJoho, "user3")

        Dim read As New TransactionDataSet
        Assert.Equal(1, adapter.FillByUserId(read.OshiraseShutokuJoho, "user3"))
        Assert.Equal("20240401120000", read.OshiraseShutokuJoho(0).OshiraseShutokuNichiji)
    End Sub

    <Fact>
    Public Sub ClaimDefinitionCacheIsReadBack()
        ' 請求情報定義ファイルはダウンロードしたまま暗号化して保存し(SendShomeiLogic)、データセットとして読む
        Const definition As String = "<請求情報定義><項目定義><交換情報識別番号>7111</交換情報識別番号>" &
            "<レコード種別コード>01</レコード種別コード><項目順序>3</項目順序><必須>True</必須><形式>YYYYMM</形式></項目定義></請求情報定義>"
        ' ReadXML is given this same name and must resolve it under GCstrSettingDataFolder to
        ' return True.
        Const fileName As String = "SeikyuInfoDefinition_20240401000000"
        FileUtil.CreateFileEnc(Path.Combine(ConstPath.GCstrSettingDataFolder, fileName), Encoding.UTF8.GetBytes(definition))

        Dim dataSet As New SeikyuInfoDefinitionDataSet
        Assert.True(New SeikyuInfoDataSet(dataSet, fileName).ReadXML())
        ' Element values map to columns: 形式 gives Keishiki "YYYYMM", and 項目順序 gives Bango, kept as
        ' the string "3".
        Assert.Equal("YYYYMM", dataSet.KomokuDef(0).Keishiki)
        Assert.Equal("3", dataSet.KomokuDef(0).Bango)
    End Sub

End Class
