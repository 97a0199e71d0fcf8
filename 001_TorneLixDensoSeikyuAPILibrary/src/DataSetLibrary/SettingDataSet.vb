Namespace Global.TorneLix.DataSetLibrary

    ''' <summary>
    ''' 設定情報
    ''' </summary>
    Friend Class SettingDataSet
        Inherits DataSet

        ''' <summary>
        ''' The auto-property initializer creates the table before the constructor body adds it to
        ''' Tables.
        ''' </summary>
        Friend ReadOnly Property NetworkInfo As New NetworkInfoDataTable

        Friend Sub New()
            Tables.AddRange({NetworkInfo})
        End Sub

        ''' <summary>
        ''' ネットワーク情報
        ''' </summary>
        Friend Class NetworkInfoDataTable
            Inherits TypedTable(Of NetworkInfoRow)

            Friend Sub New()
                ' No column names are passed, unlike every other table in these datasets, and
                ' NetworkInfoRow declares no properties, so no typed accessor reads a NetworkInfo
                ' value.
                MyBase.New("NetworkInfo", Function(b) New NetworkInfoRow(b))
            End Sub

        End Class

        ''' <summary>
        ''' A row type with only the builder constructor, which the table's factory lambda needs to
        ''' call New NetworkInfoRow(b).
        ''' </summary>
        Friend Class NetworkInfoRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

        End Class

    End Class

    ''' <summary>
    ''' 請求情報定義(サーバから取得する請求情報定義ファイル)。XMLの名前は各カラムのCaption。
    ''' </summary>
    Friend Class SeikyuInfoDefinitionDataSet
        Inherits DataSet

        ''' <summary>
        ''' The four definition tables are independent; no DataRelation or constraint ties their
        ''' shared columns together here.
        ''' </summary>
        Friend ReadOnly Property KokanJohoShikibetsuBangoDef As New KokanJohoShikibetsuBangoDefDataTable
        Friend ReadOnly Property DataRecordDef As New DataRecordDefDataTable
        Friend ReadOnly Property KomokuDef As New KomokuDefDataTable
        Friend ReadOnly Property DataShubetsuShoruiMeishoDef As New DataShubetsuShoruiMeishoDefDataTable

        Friend Sub New()
            ' The tables are registered in this order, so KokanJohoShikibetsuBangoDef is Tables(0)
            ' and DataShubetsuShoruiMeishoDef is Tables(3).
            Tables.AddRange({KokanJohoShikibetsuBangoDef, DataRecordDef, KomokuDef, DataShubetsuShoruiMeishoDef})
        End Sub

        ''' <summary>
        ''' 交換情報識別番号定義
        ''' </summary>
        Friend Class KokanJohoShikibetsuBangoDefDataTable
            Inherits TypedTable(Of KokanJohoShikibetsuBangoDefRow)

            Friend Sub New()
                ' Each entry reads name:caption. The row properties use the name before the colon,
                ' and the Japanese text after it is the caption.
                MyBase.New("KokanJohoShikibetsuBangoDef", Function(b) New KokanJohoShikibetsuBangoDefRow(b),
                           "DataShubetsu:データ種別", "KokanJohoShikibetsuBango:交換情報識別番号")
            End Sub

        End Class

        Friend Class KokanJohoShikibetsuBangoDefRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Friend ReadOnly Property DataShubetsu As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property KokanJohoShikibetsuBango As String
                Get
                    Return GetText()
                End Get
            End Property

        End Class

        ''' <summary>
        ''' データレコード定義
        ''' </summary>
        Friend Class DataRecordDefDataTable
            Inherits TypedTable(Of DataRecordDefRow)

            Friend Sub New()
                ' KokanJohoShikibetsuBango and RecordShubetsuCode also appear in KomokuDef, so a
                ' record definition and its item definitions can be paired on these two values;
                ' nothing here enforces that pairing.
                MyBase.New("DataRecordDef", Function(b) New DataRecordDefRow(b),
                           "KokanJohoShikibetsuBango:交換情報識別番号", "RecordShubetsuCode:レコード種別コード", "Komokusu:項目数")
            End Sub

        End Class

        Friend Class DataRecordDefRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Friend ReadOnly Property KokanJohoShikibetsuBango As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property RecordShubetsuCode As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' Komokusu is held as text even though its caption names a count, so it needs parsing
            ''' before comparison or arithmetic.
            ''' </summary>
            Friend ReadOnly Property Komokusu As String
                Get
                    Return GetText()
                End Get
            End Property

        End Class

        ''' <summary>
        ''' 項目定義
        ''' </summary>
        Friend Class KomokuDefDataTable
            Inherits TypedTable(Of KomokuDefRow)

            Friend Sub New()
                ' The caption of Bango is 項目順序, an ordering, yet the value is text, so sorting on
                ' this column puts "10" before "9".
                MyBase.New("KomokuDef", Function(b) New KomokuDefRow(b),
                           "KokanJohoShikibetsuBango:交換情報識別番号", "RecordShubetsuCode:レコード種別コード", "Bango:項目順序",
                           "Hissu:必須", "Keishiki:形式")
            End Sub

        End Class

        Friend Class KomokuDefRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Friend ReadOnly Property KokanJohoShikibetsuBango As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property RecordShubetsuCode As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property Bango As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' Hissu and Keishiki come back as the stored strings; this class does not interpret
            ''' them.
            ''' </summary>
            Friend ReadOnly Property Hissu As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property Keishiki As String
                Get
                    Return GetText()
                End Get
            End Property

        End Class

        ''' <summary>
        ''' データ種別書類名称定義
        ''' </summary>
        Friend Class DataShubetsuShoruiMeishoDefDataTable
            Inherits TypedTable(Of DataShubetsuShoruiMeishoDefRow)

            Friend Sub New()
                ' DataShubetsu is also a column of KokanJohoShikibetsuBangoDef, so both tables can
                ' be looked up from the same value.
                MyBase.New("DataShubetsuShoruiMeishoDef", Function(b) New DataShubetsuShoruiMeishoDefRow(b),
                           "DataShubetsu:データ種別", "Shoruimei:書類名")
            End Sub

        End Class

        Friend Class DataShubetsuShoruiMeishoDefRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Friend ReadOnly Property DataShubetsu As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property Shoruimei As String
                Get
                    Return GetText()
                End Get
            End Property

        End Class

    End Class

End Namespace
