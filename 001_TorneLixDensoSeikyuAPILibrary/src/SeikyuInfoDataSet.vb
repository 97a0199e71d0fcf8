' Sets up DataSetBase for the billing definition XML. It registers the English-to-Japanese table
' names, sets the Japanese data set name, and reads the given file name from the settings data
' folder.
Imports TorneLix.DataSetLibrary

Friend Class SeikyuInfoDataSet
    Inherits DataSetBase

    Sub New(ByVal dataSet As DataSetLibrary.SeikyuInfoDefinitionDataSet, ByVal fileName As String)

        'タグ名を登録
        convertNameArray.Add("KokanJohoShikibetsuBangoDef", "交換情報識別番号定義")
        convertNameArray.Add("DataRecordDef", "データレコード定義")
        convertNameArray.Add("KomokuDef", "項目定義")
        convertNameArray.Add("DataShubetsuShoruiMeishoDef", "データ種別書類名称定義")
        dataSetNameAfterConvert = "請求情報定義"


        Me.dataSet = dataSet
        Me.directoryPath = ConstPath.GCstrSettingDataFolder
        Me.fileName = fileName


    End Sub

End Class
