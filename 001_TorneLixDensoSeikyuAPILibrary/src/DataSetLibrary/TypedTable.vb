Imports System.Runtime.CompilerServices

Namespace Global.TorneLix.DataSetLibrary

    ''' <summary>
    ''' 型付きデータテーブルの基底クラス。カラムはすべて文字列で、Captionにはファイルに書くXMLの要素名を持つ。
    ''' テーブルアダプタが読み書きの間カラム名をCaptionに替えるため、…Columnプロパティはカラムを位置で引く。
    ''' </summary>
    Friend MustInherit Class TypedTable(Of TRow As DataRow)
        Inherits TypedTableBase(Of TRow)

        ''' <summary>
        ''' Factory supplied by the derived table. NewRowFromBuilder calls it, so NewRow and
        ''' Rows.Add build the derived row type rather than a plain DataRow.
        ''' </summary>
        Private ReadOnly createRow As Func(Of DataRowBuilder, TRow)
        ''' <summary>
        ''' Declared names in column order, kept apart from Columns. ColumnOf can then resolve a
        ''' name to a position even while the live column names are something else.
        ''' </summary>
        Private ReadOnly columnNames As New List(Of String)

        ''' <param name="tableName">テーブル名</param>
        ''' <param name="createRow">型付き行の作成</param>
        ''' <param name="columns">カラム名、またはカラム名:XML要素名</param>
        Protected Sub New(ByVal tableName As String, ByVal createRow As Func(Of DataRowBuilder, TRow), ByVal ParamArray columns As String())
            Me.TableName = tableName
            Me.createRow = createRow
            ' A spec "KekkaCode:Code" gives column KekkaCode with caption Code. A spec with no
            ' colon gives one part, so name and caption are equal. With "a:b:c", the name is a and
            ' the caption is c.
            For Each column As String In columns
                Dim names As String() = column.Split(":"c)
                columnNames.Add(names(0))
                ' Every column is typed String. The caption is always the last part of the split.
                Me.Columns.Add(names(0), GetType(String)).Caption = names(names.Length - 1)
            Next
        End Sub

        Default Friend ReadOnly Property Item(ByVal index As Integer) As TRow
            Get
                Return CType(Rows(index), TRow)
            End Get
        End Property

        ''' <summary>
        ''' An undeclared name makes IndexOf return -1, and Columns(-1) throws instead of returning
        ''' Nothing.
        ''' </summary>
        Protected Function ColumnOf(ByVal columnName As String) As DataColumn
            Return Columns(columnNames.IndexOf(columnName))
        End Function

        ''' <summary>
        ''' DataTable calls this for every new row, including rows added from a value array, as
        ''' ErrorResponse does.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return createRow(builder)
        End Function

        ''' <summary>
        ''' Selectが型付き行の配列を返すようにする
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            ' Select sizes its result array with this type, so TRow must match what createRow
            ' produces.
            Return GetType(TRow)
        End Function

    End Class

    ''' <summary>
    ''' 型付き行の基底クラス。プロパティ名と同じ名前のカラムを読み書きし、DBNullは空文字として読む。
    ''' </summary>
    Friend MustInherit Class TypedRow
        Inherits DataRow

        Protected Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' When no argument is given, CallerMemberName fills in the calling property's name. A
        ''' property must therefore be named exactly like a declared column.
        ''' </summary>
        Protected Function GetText(<CallerMemberName> Optional ByVal columnName As String = Nothing) As String
            ' IsNull tests for DBNull. A column name that does not exist throws instead of giving
            ' an empty string.
            Return If(IsNull(columnName), String.Empty, CStr(Me(columnName)))
        End Function

        Protected Sub SetText(ByVal value As String, <CallerMemberName> Optional ByVal columnName As String = Nothing)
            Me(columnName) = value
        End Sub

    End Class

    ''' <summary>
    ''' 処理結果情報(サーバ返却データ共通)。結果コード、メッセージID、メッセージの順。
    ''' </summary>
    Friend Class ShoriKekkaJouhouDataTable
        Inherits TypedTable(Of ShoriKekkaJouhouRow)

        Friend Sub New()
            ' This column order matters. ErrorResponse adds values by position, and
            ' CallSendShoriJoho reads columns 0, 1 and 2 by index.
            MyBase.New("ShoriKekkaJouhou", Function(b) New ShoriKekkaJouhouRow(b), "KekkaCode", "MessageID", "MessageNaiyou")
        End Sub

    End Class

    Friend Class ShoriKekkaJouhouRow
        Inherits TypedRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Friend ReadOnly Property KekkaCode As String
            Get
                ' With no argument, GetText reads the column named KekkaCode.
                Return GetText()
            End Get
        End Property

    End Class

End Namespace
