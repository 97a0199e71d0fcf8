Namespace ResultClass
    ''' <summary>
    ''' 証明書交付申請/事業所登録.
    ''' </summary>
    Public Class ShomeiStatusResult
        Inherits CommonResult

        ''' <summary>
        ''' ステータス情報リスト.
        ''' </summary>
        Property seikyuInfoList As List(Of SeikyuInfo) = Nothing

    End Class


    ''' <summary>
    ''' One status entry for an arrival number. The basic status and the sub status each come as a
    ''' code and a display name, so logic should test the code fields. The form error fields hold a
    ''' message ID and its text.
    ''' </summary>
    Public Class SeikyuInfo

        ''' <summary>
        ''' 到達番号.
        ''' </summary>
        Property totatsuNo As String = Nothing

        ''' <summary>
        ''' 処理対象年月.
        ''' </summary>
        Property shoriTaishoNengetsu As String = Nothing

        ''' <summary>
        ''' 基本ステータスコード.
        ''' </summary>
        Property kihonStatusCode As String = Nothing

        ''' <summary>
        ''' 基本ステータス.
        ''' </summary>
        Property kihonStatusName As String = Nothing

        ''' <summary>
        ''' サブステータスコード.
        ''' </summary>
        Property subStatusCode As String = Nothing

        ''' <summary>
        ''' サブステータス.
        ''' </summary>
        Property subStatusName As String = Nothing

        ''' <summary>
        ''' 様式エラーメッセージID.
        ''' </summary>
        Property formErrorMessageId As String = Nothing

        ''' <summary>
        ''' 様式エラーメッセージ.
        ''' </summary>
        Property formErrorMessage As String = Nothing

    End Class
End Namespace
