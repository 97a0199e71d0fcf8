Namespace Global.TorneLix.DataSetLibrary

    ''' <summary>
    ''' 業務情報(ユーザ毎のお知らせ情報、お知らせ取得情報)。XMLの名前は各カラムのCaption。
    ''' </summary>
    Friend Class TransactionDataSet
        Inherits DataSet

        ''' <summary>
        ''' Both tables are created by their initializers and registered in New, so each
        ''' TransactionDataSet instance owns its own pair.
        ''' </summary>
        Friend ReadOnly Property OshiraseJoho As New OshiraseJohoDataTable
        Friend ReadOnly Property OshiraseShutokuJoho As New OshiraseShutokuJohoDataTable

        Friend Sub New()
            ' Array order fixes Tables order: OshiraseJoho is Tables(0) and OshiraseShutokuJoho is
            ' Tables(1).
            Tables.AddRange({OshiraseJoho, OshiraseShutokuJoho})
        End Sub

        ''' <summary>
        ''' お知らせ情報
        ''' </summary>
        Friend Class OshiraseJohoDataTable
            Inherits TypedTable(Of OshiraseJohoRow)

            Friend Sub New()
                ' Twenty-six name:caption columns, matching the response notice table in count but
                ' not in names (OshiraseNo versus OshiraseBangou, KoshinNichiji versus
                ' ShiteiNichiji). Values therefore cannot pass between the two by column name
                ' alone.
                MyBase.New("OshiraseJoho", Function(b) New OshiraseJohoRow(b),
                           "OshiraseNo:お知らせ番号", "Title:タイトル", "OshiraseNaiyo:お知らせ内容", "TeijiKaishibi:提示開始日",
                           "TeijiShuryobi:提示終了日", "HyojiKoshinNichiji:表示更新日時", "KoshinNichiji:更新日時",
                           "OshiraseCategoryCode:お知らせカテゴリコード", "OshiraseCategoryMei:お知らせカテゴリ名",
                           "OshiraseSubCategoryMei:お知らせサブカテゴリ名", "ShinchakuJohoFlag:新着情報フラグ", "SagyoIraiFlag:作業依頼フラグ",
                           "KidokuFlag:既読フラグ", "OshiraseShikibetsuKubun:お知らせ識別区分", "TenpuFileMei1:添付ファイル名1",
                           "TenpuFileMei2:添付ファイル名2", "TenpuFileMei3:添付ファイル名3", "TenpuFileMei4:添付ファイル名4",
                           "TenpuFileMei5:添付ファイル名5", "TenpuFileSize1:添付ファイルサイズ1", "TenpuFileSize2:添付ファイルサイズ2",
                           "TenpuFileSize3:添付ファイルサイズ3", "TenpuFileSize4:添付ファイルサイズ4", "TenpuFileSize5:添付ファイルサイズ5",
                           "KoshinUserCode:更新ユーザコード", "JigyoshoNo:事業所番号")
            End Sub

            ''' <summary>
            ''' NewRow goes through the base table, and the cast holds only if rows are built with
            ''' the factory passed to the constructor. The new row stays detached until
            ''' AddOshiraseJohoRow is called.
            ''' </summary>
            Friend Function NewOshiraseJohoRow() As OshiraseJohoRow
                Return CType(NewRow(), OshiraseJohoRow)
            End Function

            ''' <summary>
            ''' DataRowCollection.Add throws if the row already belongs to this or another table, so
            ''' pass a row from NewOshiraseJohoRow that has not been added yet.
            ''' </summary>
            Friend Sub AddOshiraseJohoRow(ByVal row As OshiraseJohoRow)
                Rows.Add(row)
            End Sub

            ''' <summary>
            ''' ColumnOf takes the column name, not the caption, so the argument is "OshiraseNo" and
            ''' not お知らせ番号.
            ''' </summary>
            Friend ReadOnly Property OshiraseNoColumn As DataColumn
                Get
                    Return ColumnOf("OshiraseNo")
                End Get
            End Property

            ''' <summary>
            ''' Only seven of the 26 columns get column accessors: OshiraseNo, the two Teiji dates,
            ''' KoshinNichiji, ShinchakuJohoFlag, KoshinUserCode and JigyoshoNo.
            ''' </summary>
            Friend ReadOnly Property TeijiKaishibiColumn As DataColumn
                Get
                    Return ColumnOf("TeijiKaishibi")
                End Get
            End Property

            Friend ReadOnly Property TeijiShuryobiColumn As DataColumn
                Get
                    Return ColumnOf("TeijiShuryobi")
                End Get
            End Property

            ''' <summary>
            ''' KoshinNichiji is a text column, so any comparison on it orders values as strings.
            ''' </summary>
            Friend ReadOnly Property KoshinNichijiColumn As DataColumn
                Get
                    Return ColumnOf("KoshinNichiji")
                End Get
            End Property

            Friend ReadOnly Property ShinchakuJohoFlagColumn As DataColumn
                Get
                    Return ColumnOf("ShinchakuJohoFlag")
                End Get
            End Property

            Friend ReadOnly Property KoshinUserCodeColumn As DataColumn
                Get
                    Return ColumnOf("KoshinUserCode")
                End Get
            End Property

            Friend ReadOnly Property JigyoshoNoColumn As DataColumn
                Get
                    Return ColumnOf("JigyoshoNo")
                End Get
            End Property

        End Class

        Friend Class OshiraseJohoRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            ''' <summary>
            ''' The setter, like the getter, passes no column name to SetText. The property name
            ''' equals the declared column name OshiraseNo, so a rename must change both places.
            ''' </summary>
            Friend Property OshiraseNo As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property Title As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property OshiraseNaiyo As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            ''' <summary>
            ''' TeijiKaishibi and TeijiShuryobi are plain strings; nothing in this row checks their
            ''' format or that one precedes the other.
            ''' </summary>
            Friend Property TeijiKaishibi As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property TeijiShuryobi As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property HyojiKoshinNichiji As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property KoshinNichiji As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property OshiraseCategoryCode As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property OshiraseCategoryMei As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property OshiraseSubCategoryMei As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            ''' <summary>
            ''' Flags are stored as strings, and this property adds no check of its own against a
            ''' fixed set of values.
            ''' </summary>
            Friend Property ShinchakuJohoFlag As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property SagyoIraiFlag As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            ''' <summary>
            ''' KidokuFlag can be set on this stored row, unlike the read-only KidokuFlag of the
            ''' response row type.
            ''' </summary>
            Friend Property KidokuFlag As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property OshiraseShikibetsuKubun As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property TenpuFileMei1 As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property TenpuFileMei2 As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property TenpuFileMei3 As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property TenpuFileMei4 As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property TenpuFileMei5 As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            ''' <summary>
            ''' Attachment sizes are text, so a size is stored exactly as given, with no numeric
            ''' conversion in this property.
            ''' </summary>
            Friend Property TenpuFileSize1 As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property TenpuFileSize2 As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property TenpuFileSize3 As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property TenpuFileSize4 As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property TenpuFileSize5 As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            ''' <summary>
            ''' KoshinUserCode is the 25th column, where the response table has ShiteiUserCode; the
            ''' names differ, so nothing links the two by name.
            ''' </summary>
            Friend Property KoshinUserCode As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            Friend Property JigyoshoNo As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

        End Class

        ''' <summary>
        ''' お知らせ取得情報
        ''' </summary>
        Friend Class OshiraseShutokuJohoDataTable
            Inherits TypedTable(Of OshiraseShutokuJohoRow)

            Friend Sub New()
                ' Two name:caption columns are declared. userID keeps its lower-case initial, and
                ' ColumnOf below is called with that exact spelling.
                MyBase.New("OshiraseShutokuJoho", Function(b) New OshiraseShutokuJohoRow(b),
                           "userID:ユーザID", "OshiraseShutokuNichiji:お知らせ取得日時")
            End Sub

            ''' <summary>
            ''' Same detached-row pattern as NewOshiraseJohoRow: the cast depends on the factory,
            ''' and the row joins the table only through AddOshiraseShutokuJohoRow.
            ''' </summary>
            Friend Function NewOshiraseShutokuJohoRow() As OshiraseShutokuJohoRow
                Return CType(NewRow(), OshiraseShutokuJohoRow)
            End Function

            ''' <summary>
            ''' Rows.Add rejects a row already attached to a table, so add each new row exactly
            ''' once.
            ''' </summary>
            Friend Sub AddOshiraseShutokuJohoRow(ByVal row As OshiraseShutokuJohoRow)
                Rows.Add(row)
            End Sub

            ''' <summary>
            ''' This is the only column accessor on this table; OshiraseShutokuNichiji has none.
            ''' </summary>
            Friend ReadOnly Property userIDColumn As DataColumn
                Get
                    Return ColumnOf("userID")
                End Get
            End Property

        End Class

        Friend Class OshiraseShutokuJohoRow
            Inherits TypedRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Friend Property userID As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

            ''' <summary>
            ''' The date-time is stored as text; the caller decides its format, and this property
            ''' does not parse it.
            ''' </summary>
            Friend Property OshiraseShutokuNichiji As String
                Get
                    Return GetText()
                End Get
                Set(ByVal value As String)
                    SetText(value)
                End Set
            End Property

        End Class

    End Class

End Namespace
