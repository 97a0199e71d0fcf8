Namespace [Enum]

    ''' <summary>
    ''' Success is 1, so Error, Cancel and FormError are 2, 3 and 4; no member equals 0, the default
    ''' value.
    ''' </summary>
    Public Enum Result As Integer

        '正常
        <LabeledEnum("正常")>
        Success = 1

        '異常
        <LabeledEnum("異常")>
        [Error]

        'キャンセル
        <LabeledEnum("キャンセル")>
        Cancel

        '形式エラー
        <LabeledEnum("形式エラー")>
        FormError

    End Enum

    ''' <summary>
    ''' Starts at 0, so an unassigned value reads as Normal.
    ''' </summary>
    Public Enum ShinchakuFlag As Integer

        '通常
        <LabeledEnum("通常")>
        Normal

        '新規
        <LabeledEnum("新規")>
        [New]

        '更新
        <LabeledEnum("更新")>
        ReNew

    End Enum


End Namespace
