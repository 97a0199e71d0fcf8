Namespace Global.TorneLix.DataSetLibrary

    ' サーバの返却データ(NetworkLogic.Response.DataSet)をテーブル名・カラム名でマージして読む型付きデータセット。

    ''' <summary>
    ''' 署名送信取消の返却データ
    ''' </summary>
    Friend Class ShomeiSoshinTorisageDataSet
        Inherits DataSet

        ''' <summary>
        ''' Auto-property initializers run before the constructor body, so this table already exists
        ''' when New adds it to Tables. Each dataset instance gets its own table object.
        ''' </summary>
        Friend ReadOnly Property ShoriKekkaJouhou As New ShoriKekkaJouhouDataTable
        ''' <summary>
        ''' This refers to the SeikyuuJouhouDataTable nested in this class, which has one column;
        ''' the class of the same name in ShomeiSoshinStatusShutokuDataSet has eight.
        ''' </summary>
        Friend ReadOnly Property SeikyuuJouhou As New SeikyuuJouhouDataTable

        Friend Sub New()
            ' Without this AddRange the tables would exist only as properties and stay outside the
            ' DataSet, so nothing done through the DataSet's Tables would reach them.
            Tables.AddRange({ShoriKekkaJouhou, SeikyuuJouhou})
        End Sub

        Friend Class SeikyuuJouhouDataTable
            Inherits TypedTable(Of SeikyuuJouhouRow)

            Friend Sub New()
                ' The arguments are the table name, a factory that wraps the DataRowBuilder in the
                ' typed row, and then the column names. The table and column names are what
                ' incoming data is matched on.
                MyBase.New("SeikyuuJouhou", Function(b) New SeikyuuJouhouRow(b),
                           "ToutatsuBangou")
            End Sub

        End Class

        Friend Class SeikyuuJouhouRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            ''' <summary>
            ''' GetText is given no column name, and this property name equals the column declared
            ''' above, so renaming one side means renaming the other.
            ''' </summary>
            Friend ReadOnly Property ToutatsuBangou As String
                Get
                    Return GetText()
                End Get
            End Property

        End Class

    End Class

    ''' <summary>
    ''' 署名送信ステータス取得の返却データ
    ''' </summary>
    Friend Class ShomeiSoshinStatusShutokuDataSet
        Inherits DataSet

        ''' <summary>
        ''' Same pattern as the cancellation dataset: the ShoriKekkaJouhou table plus a
        ''' SeikyuuJouhou table, here with status columns.
        ''' </summary>
        Friend ReadOnly Property ShoriKekkaJouhou As New ShoriKekkaJouhouDataTable
        Friend ReadOnly Property SeikyuuJouhou As New SeikyuuJouhouDataTable

        Friend Sub New()
            Tables.AddRange({ShoriKekkaJouhou, SeikyuuJouhou})
        End Sub

        Friend Class SeikyuuJouhouDataTable
            Inherits TypedTable(Of SeikyuuJouhouRow)

            Friend Sub New()
                ' Eight columns are declared, and every one has a read-only property of the same
                ' name on SeikyuuJouhouRow below; all values stay as text.
                MyBase.New("SeikyuuJouhou", Function(b) New SeikyuuJouhouRow(b),
                           "ToutatsuBangou", "ShoriTaishouNengetsu", "KihonStatusCode", "KihonStatusMei",
                           "SubStatusCode", "SubStatusMei", "ToutatsuErrorMessageID", "ToutatsuErrorMessage")
            End Sub

        End Class

        ''' <summary>
        ''' This nested class has the same name as the one in ShomeiSoshinTorisageDataSet. Because
        ''' each is nested, the two never clash, and each table builds its own row type.
        ''' </summary>
        Friend Class SeikyuuJouhouRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Friend ReadOnly Property ToutatsuBangou As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' The value is kept as the returned text; no date parsing or format check happens
            ''' here.
            ''' </summary>
            Friend ReadOnly Property ShoriTaishouNengetsu As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' Code and display name are separate columns, and nothing here checks that they agree.
            ''' </summary>
            Friend ReadOnly Property KihonStatusCode As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property KihonStatusMei As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' The sub status follows the same code/name split as the basic status.
            ''' </summary>
            Friend ReadOnly Property SubStatusCode As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property SubStatusMei As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' The message ID and its text come as two independent columns, and either can be read
            ''' without the other.
            ''' </summary>
            Friend ReadOnly Property ToutatsuErrorMessageID As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property ToutatsuErrorMessage As String
                Get
                    Return GetText()
                End Get
            End Property

        End Class

    End Class

    ''' <summary>
    ''' 署名送信点検結果取得の返却データ
    ''' </summary>
    Friend Class ShomeiSoshinTenkenKekkaShutokuDataSet
        Inherits DataSet

        Friend ReadOnly Property ShoriKekkaJouhou As New ShoriKekkaJouhouDataTable
        ''' <summary>
        ''' This table is declared with its own nested class; no other dataset here reuses
        ''' ShomeiTenkenKekkaJouhouDataTable.
        ''' </summary>
        Friend ReadOnly Property ShomeiTenkenKekkaJouhou As New ShomeiTenkenKekkaJouhouDataTable

        Friend Sub New()
            Tables.AddRange({ShoriKekkaJouhou, ShomeiTenkenKekkaJouhou})
        End Sub

        Friend Class ShomeiTenkenKekkaJouhouDataTable
            Inherits TypedTable(Of ShomeiTenkenKekkaJouhouRow)

            Friend Sub New()
                ' File content and file name are two separate text columns, and this class
                ' performs no conversion of the file column.
                MyBase.New("ShomeiTenkenKekkaJouhou", Function(b) New ShomeiTenkenKekkaJouhouRow(b),
                           "ShomeiTenkenKekkaFile", "ShomeiTenkenKekkaFileName")
            End Sub

        End Class

        Friend Class ShomeiTenkenKekkaJouhouRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            ''' <summary>
            ''' The value is returned as the stored string; any conversion to bytes or writing to
            ''' disk is left to callers.
            ''' </summary>
            Friend ReadOnly Property ShomeiTenkenKekkaFile As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' The file name arrives separately from the content, so nothing here derives it from
            ''' the file column.
            ''' </summary>
            Friend ReadOnly Property ShomeiTenkenKekkaFileName As String
                Get
                    Return GetText()
                End Get
            End Property

        End Class

    End Class

    ''' <summary>
    ''' 署名送信取消結果取得の返却データ
    ''' </summary>
    Friend Class ShomeiSoshinTorikeshiKekkaShutokuDataSet
        Inherits DataSet

        Friend ReadOnly Property ShoriKekkaJouhou As New ShoriKekkaJouhouDataTable
        Friend ReadOnly Property ShomeiTorikeshiKekkaJouhou As New ShomeiTorikeshiKekkaJouhouDataTable

        Friend Sub New()
            Tables.AddRange({ShoriKekkaJouhou, ShomeiTorikeshiKekkaJouhou})
        End Sub

        Friend Class ShomeiTorikeshiKekkaJouhouDataTable
            Inherits TypedTable(Of ShomeiTorikeshiKekkaJouhouRow)

            Friend Sub New()
                ' Four columns are declared, including TorikeshiToutatsuBangou; this table has no
                ' column named ToutatsuBangou, unlike the SeikyuuJouhou tables.
                MyBase.New("ShomeiTorikeshiKekkaJouhou", Function(b) New ShomeiTorikeshiKekkaJouhouRow(b),
                           "TorikeshiToutatsuBangou", "ShomeiTorikeshiKekkaFlag", "ShomeiTorikeshiKekkaFileName",
                           "ShomeiTorikeshiKekkaFile")
            End Sub

        End Class

        Friend Class ShomeiTorikeshiKekkaJouhouRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Friend ReadOnly Property TorikeshiToutatsuBangou As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' The flag is text, not Boolean, so callers compare it as a string.
            ''' </summary>
            Friend ReadOnly Property ShomeiTorikeshiKekkaFlag As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property ShomeiTorikeshiKekkaFileName As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property ShomeiTorikeshiKekkaFile As String
                Get
                    Return GetText()
                End Get
            End Property

        End Class

    End Class

    ''' <summary>
    ''' 通知文書一覧取得の返却データ
    ''' </summary>
    Friend Class TsuchiBunshoIchiranShutokuDataSet
        Inherits DataSet

        Friend ReadOnly Property ShoriKekkaJouhou As New ShoriKekkaJouhouDataTable
        Friend ReadOnly Property TsuuchiBunshoJouhou As New TsuuchiBunshoJouhouDataTable

        Friend Sub New()
            Tables.AddRange({ShoriKekkaJouhou, TsuuchiBunshoJouhou})
        End Sub

        Friend Class TsuuchiBunshoJouhouDataTable
            Inherits TypedTable(Of TsuuchiBunshoJouhouRow)

            Friend Sub New()
                ' Eight columns are declared. Only JuryouKakuninJoutaiMei and JuryouKakuninNichiji
                ' get IsNull helpers on the row below; the code column JuryouKakuninJoutaiCode has
                ' none.
                MyBase.New("TsuuchiBunshoJouhou", Function(b) New TsuuchiBunshoJouhouRow(b),
                           "TsuuchiBunshoBangou", "ShoruiMei", "ShoriTaishouNengetsu", "DataTypeMei",
                           "JuryouKakuninJoutaiCode", "JuryouKakuninJoutaiMei", "ShokuinHakkouNichiji",
                           "JuryouKakuninNichiji")
            End Sub

        End Class

        Friend Class TsuuchiBunshoJouhouRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            ''' <summary>
            ''' The number is read as text, so it keeps its exact returned form, leading zeros
            ''' included.
            ''' </summary>
            Friend ReadOnly Property TsuuchiBunshoBangou As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property ShoruiMei As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property ShoriTaishouNengetsu As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property DataTypeMei As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property JuryouKakuninJoutaiCode As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property JuryouKakuninJoutaiMei As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' The date-time is kept as the returned string; no time zone or format conversion is
            ''' done here.
            ''' </summary>
            Friend ReadOnly Property ShokuinHakkouNichiji As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property JuryouKakuninNichiji As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' This wraps DataRow.IsNull, which is true when the cell holds DBNull. Use it to
            ''' detect an absent value before reading the property.
            ''' </summary>
            Friend Function IsJuryouKakuninJoutaiMeiNull() As Boolean
                Return IsNull("JuryouKakuninJoutaiMei")
            End Function

            ''' <summary>
            ''' Same check for this date-time column; ShokuinHakkouNichiji has no such helper.
            ''' </summary>
            Friend Function IsJuryouKakuninNichijiNull() As Boolean
                Return IsNull("JuryouKakuninNichiji")
            End Function

        End Class

    End Class

    ''' <summary>
    ''' 通知文書ファイル取得の返却データ
    ''' </summary>
    Friend Class TsuchiBunshoFileDownloadDataSet
        Inherits DataSet

        Friend ReadOnly Property ShoriKekkaJouhou As New ShoriKekkaJouhouDataTable
        Friend ReadOnly Property TsuuchiBunshoFileJouhou As New TsuuchiBunshoFileJouhouDataTable

        Friend Sub New()
            Tables.AddRange({ShoriKekkaJouhou, TsuuchiBunshoFileJouhou})
        End Sub

        Friend Class TsuuchiBunshoFileJouhouDataTable
            Inherits TypedTable(Of TsuuchiBunshoFileJouhouRow)

            Friend Sub New()
                ' Same two-column file shape as the ShomeiTenkenKekkaJouhou table, under its own
                ' table name TsuuchiBunshoFileJouhou.
                MyBase.New("TsuuchiBunshoFileJouhou", Function(b) New TsuuchiBunshoFileJouhouRow(b),
                           "TsuuchiBunshoFile", "TsuuchiBunshoFileName")
            End Sub

        End Class

        Friend Class TsuuchiBunshoFileJouhouRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            ''' <summary>
            ''' The value is text like every column here; this class does no conversion of the file
            ''' content.
            ''' </summary>
            Friend ReadOnly Property TsuuchiBunshoFile As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property TsuuchiBunshoFileName As String
                Get
                    Return GetText()
                End Get
            End Property

        End Class

    End Class

    ''' <summary>
    ''' お知らせ情報一覧取得の返却データ
    ''' </summary>
    Friend Class OshiraseJohoIchiranDataSet
        Inherits DataSet

        Friend ReadOnly Property ShoriKekkaJouhou As New ShoriKekkaJouhouDataTable
        Friend ReadOnly Property OshiraseJouhou As New OshiraseJouhouDataTable
        ''' <summary>
        ''' This table holds a single column, OshiraseJouhouShutokuNichiji, kept apart from the
        ''' notice rows.
        ''' </summary>
        Friend ReadOnly Property OshiraseJouhouShutokuJouhou As New OshiraseJouhouShutokuJouhouDataTable
        ''' <summary>
        ''' A table of notice numbers only, using the same OshiraseBangou column name as
        ''' OshiraseJouhou.
        ''' </summary>
        Friend ReadOnly Property OshiraseSakujoJouhou As New OshiraseSakujoJouhouDataTable

        Friend Sub New()
            ' Array order becomes Tables order, so ShoriKekkaJouhou is Tables(0) and
            ' OshiraseSakujoJouhou is Tables(3); code that indexes by position depends on this.
            Tables.AddRange({ShoriKekkaJouhou, OshiraseJouhou, OshiraseJouhouShutokuJouhou, OshiraseSakujoJouhou})
        End Sub

        Friend Class OshiraseJouhouDataTable
            Inherits TypedTable(Of OshiraseJouhouRow)

            Friend Sub New()
                ' Twenty-six columns are declared. Attachments are flattened into five name
                ' columns and five size columns, so at most five attachments per notice fit this
                ' shape.
                MyBase.New("OshiraseJouhou", Function(b) New OshiraseJouhouRow(b),
                           "OshiraseBangou", "Title", "OshiraseNaiyou", "TeijiKaishibi", "TeijiShuuryoubi",
                           "HyoujiYouShiteiNichiji", "ShiteiNichiji", "OshiraseCategoryCode", "OshiraseCategoryMei",
                           "OshiraseSubCategoryMei", "ShinchakuJouhouFlag", "SagyouIraiFlag", "KidokuFlag",
                           "OshiraseShikibetsuKubun", "TenpuFileMei1", "TenpuFileMei2", "TenpuFileMei3",
                           "TenpuFileMei4", "TenpuFileMei5", "TenpuFileSize1", "TenpuFileSize2", "TenpuFileSize3",
                           "TenpuFileSize4", "TenpuFileSize5", "ShiteiUserCode", "JigyoushoNo")
            End Sub

        End Class

        Friend Class OshiraseJouhouRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            ''' <summary>
            ''' TransactionDataSet's notice table has no OshiraseBangou column; it calls its number
            ''' column OshiraseNo.
            ''' </summary>
            Friend ReadOnly Property OshiraseBangou As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property Title As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property OshiraseNaiyou As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property TeijiKaishibi As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property TeijiShuuryoubi As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' HyoujiYouShiteiNichiji and ShiteiNichiji are two distinct date-time columns, both
            ''' kept as text.
            ''' </summary>
            Friend ReadOnly Property HyoujiYouShiteiNichiji As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property ShiteiNichiji As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property OshiraseCategoryCode As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property OshiraseCategoryMei As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property OshiraseSubCategoryMei As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' Flags are text values with no conversion to Boolean, so comparisons on them are
            ''' string comparisons.
            ''' </summary>
            Friend ReadOnly Property ShinchakuJouhouFlag As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property SagyouIraiFlag As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property KidokuFlag As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property OshiraseShikibetsuKubun As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property TenpuFileMei1 As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property TenpuFileMei2 As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property TenpuFileMei3 As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property TenpuFileMei4 As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property TenpuFileMei5 As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' Sizes are strings too, so arithmetic on them needs parsing by the caller.
            ''' </summary>
            Friend ReadOnly Property TenpuFileSize1 As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property TenpuFileSize2 As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property TenpuFileSize3 As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property TenpuFileSize4 As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property TenpuFileSize5 As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' This is one of the two columns on this row with an IsNull helper (see
            ''' IsShiteiUserCodeNull).
            ''' </summary>
            Friend ReadOnly Property ShiteiUserCode As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property JigyoushoNo As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' Only KidokuFlag and ShiteiUserCode get null checks on this row; no other column has
            ''' such a test here.
            ''' </summary>
            Friend Function IsKidokuFlagNull() As Boolean
                Return IsNull("KidokuFlag")
            End Function

            Friend Function IsShiteiUserCodeNull() As Boolean
                Return IsNull("ShiteiUserCode")
            End Function

        End Class

        Friend Class OshiraseJouhouShutokuJouhouDataTable
            Inherits TypedTable(Of OshiraseJouhouShutokuJouhouRow)

            Friend Sub New()
                ' This table has one column only; unlike OshiraseJouhou and OshiraseSakujoJouhou,
                ' it has no OshiraseBangou column to join on.
                MyBase.New("OshiraseJouhouShutokuJouhou", Function(b) New OshiraseJouhouShutokuJouhouRow(b),
                           "OshiraseJouhouShutokuNichiji")
            End Sub

        End Class

        Friend Class OshiraseJouhouShutokuJouhouRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Friend ReadOnly Property OshiraseJouhouShutokuNichiji As String
                Get
                    Return GetText()
                End Get
            End Property

        End Class

        Friend Class OshiraseSakujoJouhouDataTable
            Inherits TypedTable(Of OshiraseSakujoJouhouRow)

            Friend Sub New()
                ' The table holds only OshiraseBangou, so each row names a notice and nothing
                ' else.
                MyBase.New("OshiraseSakujoJouhou", Function(b) New OshiraseSakujoJouhouRow(b),
                           "OshiraseBangou")
            End Sub

        End Class

        Friend Class OshiraseSakujoJouhouRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Friend ReadOnly Property OshiraseBangou As String
                Get
                    Return GetText()
                End Get
            End Property

        End Class

    End Class

    ''' <summary>
    ''' お知らせ既読情報更新の返却データ
    ''' </summary>
    Friend Class OshiraseKidokuJohoKoshinDataSet
        Inherits DataSet

        ''' <summary>
        ''' This is the only table the dataset declares; it has no nested table classes of its own.
        ''' </summary>
        Friend ReadOnly Property ShoriKekkaJouhou As New ShoriKekkaJouhouDataTable

        Friend Sub New()
            Tables.AddRange({ShoriKekkaJouhou})
        End Sub

    End Class

    ''' <summary>
    ''' お知らせ添付ファイル取得の返却データ
    ''' </summary>
    Friend Class OshiraseTenpuFileDownloadDataSet
        Inherits DataSet

        Friend ReadOnly Property ShoriKekkaJouhou As New ShoriKekkaJouhouDataTable
        ''' <summary>
        ''' The table and its row classes are spelled with Temp, while the dataset name uses Tenpu;
        ''' the incoming table name must match this spelling.
        ''' </summary>
        Friend ReadOnly Property OshiraseTempFileJouhou As New OshiraseTempFileJouhouDataTable

        Friend Sub New()
            Tables.AddRange({ShoriKekkaJouhou, OshiraseTempFileJouhou})
        End Sub

        Friend Class OshiraseTempFileJouhouDataTable
            Inherits TypedTable(Of OshiraseTempFileJouhouRow)

            Friend Sub New()
                ' One column, TempFile, which may hold DBNull (see IsTempFileNull).
                MyBase.New("OshiraseTempFileJouhou", Function(b) New OshiraseTempFileJouhouRow(b),
                           "TempFile")
            End Sub

        End Class

        Friend Class OshiraseTempFileJouhouRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Friend ReadOnly Property TempFile As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' Returns True when TempFile holds DBNull, the case to test before using the file
            ''' column.
            ''' </summary>
            Friend Function IsTempFileNull() As Boolean
                Return IsNull("TempFile")
            End Function

        End Class

    End Class

    ''' <summary>
    ''' 指定ファイル取得の返却データ
    ''' </summary>
    Friend Class ShiteiFileDownloadDataSet
        Inherits DataSet

        Friend ReadOnly Property ShoriKekkaJouhou As New ShoriKekkaJouhouDataTable
        Friend ReadOnly Property DownloadFileJouhou As New DownloadFileJouhouDataTable

        Friend Sub New()
            Tables.AddRange({ShoriKekkaJouhou, DownloadFileJouhou})
        End Sub

        Friend Class DownloadFileJouhouDataTable
            Inherits TypedTable(Of DownloadFileJouhouRow)

            Friend Sub New()
                ' Three columns: the file, its name, and KoushinNichiji, a date-time kept as text.
                MyBase.New("DownloadFileJouhou", Function(b) New DownloadFileJouhouRow(b),
                           "DownloadFile", "DownloadFileMei", "KoushinNichiji")
            End Sub

        End Class

        Friend Class DownloadFileJouhouRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            ''' <summary>
            ''' This file content column is the only one on the row with a null check.
            ''' </summary>
            Friend ReadOnly Property DownloadFile As String
                Get
                    Return GetText()
                End Get
            End Property

            Friend ReadOnly Property DownloadFileMei As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' KoushinNichiji is text, so comparing two values orders them as strings, not as
            ''' dates.
            ''' </summary>
            Friend ReadOnly Property KoushinNichiji As String
                Get
                    Return GetText()
                End Get
            End Property

            ''' <summary>
            ''' DownloadFileMei and KoushinNichiji have no matching null check on this row.
            ''' </summary>
            Friend Function IsDownloadFileNull() As Boolean
                Return IsNull("DownloadFile")
            End Function

        End Class

    End Class

End Namespace
