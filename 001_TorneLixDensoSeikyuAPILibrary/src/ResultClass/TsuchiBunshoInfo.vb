Namespace ResultClass
''' <summary>
''' The two Date properties default to Nothing, which for Date means DateTime.MinValue rather than
''' an absent value; the string fields start as Nothing.
''' </summary>
Public Class TsuchiBunshoInfo

#Region "プロパティ"

    ''' <summary>
    ''' 通知文書番号
    ''' </summary>
    Public Property tsuchiBunshoNo As String = Nothing

    ''' <summary>
    ''' 通知文書名称
    ''' </summary>
    Public Property tsuchiBunshoName As String = Nothing

    ''' <summary>
    ''' 処理対象年月
    ''' </summary>
    Public Property shoriTaishoNengetsu As String = Nothing

    ''' <summary>
    ''' データ種別
    ''' </summary>
    Public Property dataType As String = Nothing

    ''' <summary>
    ''' 受領確認状態コード
    ''' </summary>
    Public Property juryoKakuninStatusCode As String = Nothing

    ''' <summary>
    ''' 受領確認状態名称
    ''' </summary>
    Public Property juryoKakuninStatusName As String = Nothing

    ''' <summary>
    ''' 職員発行日時
    ''' </summary>
    Public Property shokuinHakkoNichiji As Date = Nothing

    ''' <summary>
    ''' 受領確認日時
    ''' </summary>
    Public Property juryoKakuninNichiji As Date = Nothing

#End Region

End Class
End Namespace
