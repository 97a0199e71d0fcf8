Namespace ResultClass
    ''' <summary>
    ''' 請求情報チェックAPIから返却する結果を受け取るクラス.
    ''' </summary>
    Friend Class SeikyuuJouhouCheckResult
        Inherits CommonResult
        ''' <summary>
        ''' 処理対象年月.
        ''' </summary>
        Friend Property shoriTaishoNengetsu As String = Nothing

        ''' <summary>
        ''' 請求区分.
        ''' </summary>
        Friend Property seikyuKubun As String = Nothing

        ''' <summary>
        ''' サービス提供年月リスト.
        ''' </summary>
        Friend Property serviceTeikyoNengetsuList As List(Of String) = Nothing

        ''' <summary>
        ''' 書類名称とその書類の種類数.
        ''' </summary>
        Friend Property shoruiMeiCountDic As Dictionary(Of String, Integer) = Nothing
        ''' <summary>
        ''' サービス提供年月別のデータ種別の所有リスト.
        ''' </summary>
        Friend Property dataShubetsuHaveDic As Dictionary(Of String, List(Of String)) = Nothing

        ''' <summary>
        ''' エラー発生時、どこでエラー発生したか.
        ''' </summary>
        Friend Property seikyuCheckErrorInfo As SeikyuCheckErrorInfo = Nothing

    End Class
End Namespace
