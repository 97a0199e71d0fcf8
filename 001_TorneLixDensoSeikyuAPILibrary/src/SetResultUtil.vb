' Turns the server's reply to one requested process into the matching result object, and for
' notice processes also keeps the local transaction database and attachment files in step.
' SetResponseDataToResultClass merges the raw response DataSet into the typed DataSet for that
' process and hands it to one SetResult method. Each SetResult method first copies the result
' code, message ID and message from row 0 of ShoriKekkaJouhou through SetCommonResultInfo, and
' most fill their process fields only when that gives Success. For the notice list,
' SaveOshiraseJoho first merges server notices into the user's local OshiraseJoho table, prunes it
' and records the fetch time, and only then is the local table read back into the result. The
' constructor chosen sets the instance state that later paths read: the office filter for the
' notice list, the notice-number list for read flags, and the attachment key for attachment
' downloads.
Imports TorneLix.DataSetLibrary

''' <summary>
''' サーバから返却されたデータの処理を行うユーティリティ
''' </summary>
Friend Class SetResultUtil

    ' 事業所No
    Private jigyoshoNo As String = Nothing
    ' お知らせ番号リスト
    Private oshiraseNoList As List(Of String) = Nothing
    ' お知らせ番号
    Private oshiraseNo As String = Nothing
    ' 更新日時
    Private koshinNichiji As String = Nothing
    ' お知らせ・添付ファイルNo
    Private tempFileNo As Integer = Nothing
    ' お知らせ添付ファイル名
    Private tenpuFileMei As String = Nothing

    ''' <summary>
    ''' Leaves every field at its default, with strings Nothing and tempFileNo 0. If this instance
    ''' handles OshiraseIchiranShutoku, no office filter applies and every local notice of the user
    ''' is returned.
    ''' </summary>
    Friend Sub New()

    End Sub
    ''' <summary>
    ''' 事業所Noを指定してお知らせを取得する場合のコンストラクタ
    ''' </summary>
    ''' <param name="_jigyoshoNo">事業所No</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal _jigyoshoNo As String)
        ' SetResultOshiraseJohoIchiran reads this value: when it is not Nothing, only local rows
        ' whose JigyoshoNo equals it go into the result.
        jigyoshoNo = _jigyoshoNo
    End Sub

    ''' <summary>
    ''' お知らせ番号リストが指定されている場合お知らせ既読フラグに1を立てるコンストラクタ
    ''' </summary>
    ''' <param name="_oshiraseNoList">お知らせ番号リスト</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal _oshiraseNoList As List(Of String))
        ' UpdateKidokuJoho reads this list when the process is OshiraseKidokuJouhouKoshin; any
        ' other constructor leaves it Nothing.
        oshiraseNoList = _oshiraseNoList
    End Sub

    ''' <summary>
    ''' お知らせ添付ファイル取得用コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New(ByVal _oshiraseNo As String, ByVal _koshinNichiji As String, ByVal _tempFileNo As Integer, ByVal _tenpuFileMei As String)
        ' SaveOshiraseTempFile uses these four values to build the save path through
        ' ConstPath.GCstrOshiraseTenpuFile. The notice number, update time and file number reach
        ' it as parameters, while tenpuFileMei is read straight from the field, so only this
        ' constructor gives it a value.
        oshiraseNo = _oshiraseNo
        koshinNichiji = _koshinNichiji
        tempFileNo = _tempFileNo
        tenpuFileMei = _tenpuFileMei
    End Sub

    ''' <summary>
    ''' サーバから要求した処理の対象データを処理結果クラスにセットする。
    ''' </summary>
    ''' <param name="process">要求した処理</param>
    ''' <param name="response">サーバからの返却データ</param>
    ''' <param name="baseResultClass">処理結果クラス</param>
    ''' <returns>False:サーバからの返却データの内容が異常  True:サーバから返却されたデータの内容が正常</returns>
    ''' <remarks></remarks>
    Friend Function SetResponseDataToResultClass(ByVal process As ProcessName, ByVal response As NetworkLogic.Response, ByVal baseResultClass As ResultClass.CommonResult) As Boolean

        ' Only two exception types are handled here. An InvalidCastException, raised when
        ' baseResultClass is not the subtype a case casts to, becomes a DataAccessException; a
        ' DataAccessException thrown by the callees is rethrown; any other exception, such as a
        ' FormatException from Base64 or date parsing, passes out unchanged.
        Try
            ' The cancel flag is tested before the process dispatch, so a cancelled reply returns
            ' True for any process, even one the Select Case below does not handle.
            If response.CancelFlag = True Then
                '処理結果クラスに値をセット
                If Not IsNothing(response.DataSet) Then
                    ' The untyped response DataSet is read by table name here because no typed
                    ' merge has happened yet. The common info is copied first so that the message
                    ' ID and message survive, and then the result is overwritten with Cancel
                    ' whatever code the server sent.
                    SetCommonResultInfo(response.DataSet.Tables("ShoriKekkaJouhou").AsEnumerable.ElementAtOrDefault(0), baseResultClass)
                End If
                'キャンセルの場合は、ここで処理を終了する
                baseResultClass.result = [Enum].Result.Cancel
                ' True marks the reply content as normal; the caller sees the cancellation only
                ' through result = Cancel.
                Return True
            End If
            '要求した処理単位で処理を分岐する
            Select Case process
                ' Merge is given MissingSchemaAction.Ignore, so tables and columns that the typed
                ' set does not define are dropped instead of added; the handlers see only columns
                ' of the typed schema. The same merge repeats in every case below.
                Case ProcessName.ShomeiSoushinTorikeshi
                    ' If the caller built a result object of another subtype, CType throws
                    ' InvalidCastException here, and the Catch below turns it into
                    ' DataAccessException.
                    Dim shomeiTorikeshiResult As ResultClass.ShomeiTorikeshiResult = CType(baseResultClass, ResultClass.ShomeiTorikeshiResult)
                    'サーバから返却されたデータをデータセットにセット
                    Dim dataSet = New DataSetLibrary.ShomeiSoshinTorisageDataSet()
                    '元データセットを返却されうるデータを含んだデータセットにマージ
                    dataSet.Merge(response.DataSet, True, MissingSchemaAction.Ignore)

                    'サーバから返却されたデータを処理結果クラスにセクト
                    SetResultCancelShomeiSoshin(dataSet, shomeiTorikeshiResult)
                    ' True is returned even when the server code was 0002 or 0003; the error shows
                    ' only in the result's own result field.
                    Return True

                ' Handled by SetResultGetShomeiStatus, which turns every SeikyuuJouhou row into a
                ' SeikyuInfo entry when the code is Success.
                Case ProcessName.ShomeiSoushinStatusShutoku
                    Dim shomeiStatusResult As ResultClass.ShomeiStatusResult = CType(baseResultClass, ResultClass.ShomeiStatusResult)
                    'サーバから返却されたデータをデータセットにセット
                    Dim dataSet = New DataSetLibrary.ShomeiSoshinStatusShutokuDataSet()
                    '元データセットを返却されうるデータを含んだデータセットにマージ
                    dataSet.Merge(response.DataSet, True, MissingSchemaAction.Ignore)

                    'サーバから返却されたデータを処理結果クラスにセクト
                    SetResultGetShomeiStatus(dataSet, shomeiStatusResult)
                    Return True

                ' Handled by SetResultGetShomeiSoshinTenkenKekka, which decodes the first
                ' check-result file into a MemoryStream when the code is Success.
                Case ProcessName.ShomeiSoushinTenkenKekkaShutoku
                    Dim shomeiTenkenResult As ResultClass.ShomeiTenkenResult = CType(baseResultClass, ResultClass.ShomeiTenkenResult)
                    'サーバから返却されたデータをデータセットにセット
                    Dim dataSet = New DataSetLibrary.ShomeiSoshinTenkenKekkaShutokuDataSet()
                    '元データセットを返却されうるデータを含んだデータセットにマージ
                    dataSet.Merge(response.DataSet, True, MissingSchemaAction.Ignore)

                    'サーバから返却されたデータを処理結果クラスにセクト
                    SetResultGetShomeiSoshinTenkenKekka(dataSet, shomeiTenkenResult)
                    Return True

                ' Handled by SetResultGetShomeiSoshinTorikeshiKekka, which builds one
                ' TorikeshiKekkaInfo per returned row, with the file decoded when present.
                Case ProcessName.ShomeiSoushinTorikeshiKekkaShutoku
                    Dim shomeiTorikeshiKekkaResult As ResultClass.ShomeiTorikeshiKekkaResult = CType(baseResultClass, ResultClass.ShomeiTorikeshiKekkaResult)
                    'サーバから返却されたデータをデータセットにセット
                    Dim dataSet = New DataSetLibrary.ShomeiSoshinTorikeshiKekkaShutokuDataSet()
                    '元データセットを返却されうるデータを含んだデータセットにマージ
                    dataSet.Merge(response.DataSet, True, MissingSchemaAction.Ignore)

                    'サーバから返却されたデータを処理結果クラスにセクト
                    SetResultGetShomeiSoshinTorikeshiKekka(dataSet, shomeiTorikeshiKekkaResult)
                    Return True

                ' Handled by SetResultGetTsuchiBunshoIchiran, which maps rows without checking the
                ' result code.
                Case ProcessName.TsuuchibunshoIchiranShutoku
                    Dim tsuchiBunshoListResult As ResultClass.TsuchiBunshoListResult = CType(baseResultClass, ResultClass.TsuchiBunshoListResult)
                    'サーバから返却されたデータをデータセットにセット
                    Dim dataSet = New DataSetLibrary.TsuchiBunshoIchiranShutokuDataSet()
                    '元データセットを返却されうるデータを含んだデータセットにマージ
                    dataSet.Merge(response.DataSet, True, MissingSchemaAction.Ignore)

                    'サーバから返却されたデータを処理結果クラスにセクト
                    SetResultGetTsuchiBunshoIchiran(dataSet, tsuchiBunshoListResult)
                    Return True

                ' Handled by SetResultGetTsuchiBunshoFile, which decodes the first document file
                ' row when the code is Success.
                Case ProcessName.TsuuchibunshoFileDownload
                    Dim tsuchiBunshoFileResult As ResultClass.TsuchiBunshoFileResult = CType(baseResultClass, ResultClass.TsuchiBunshoFileResult)
                    'サーバから返却されたデータをデータセットにセット
                    Dim dataSet = New DataSetLibrary.TsuchiBunshoFileDownloadDataSet()
                    '元データセットを返却されうるデータを含んだデータセットにマージ
                    dataSet.Merge(response.DataSet, True, MissingSchemaAction.Ignore)

                    'サーバから返却されたデータを処理結果クラスにセット
                    SetResultGetTsuchiBunshoFile(dataSet, tsuchiBunshoFileResult)
                    Return True

                ' The order matters: SaveOshiraseJoho writes the server notices into the local
                ' database first, and SetResultOshiraseJohoIchiran then reads the local table
                ' back. The returned list therefore reflects the merged local state, including
                ' earlier notices and local read flags, not the raw reply. response.UserId keys
                ' both steps.
                Case ProcessName.OshiraseIchiranShutoku
                    Dim oshiraseInfoResult As ResultClass.OshiraseInfoResult = CType(baseResultClass, ResultClass.OshiraseInfoResult)
                    'サーバから返却されたデータをデータセットにセット
                    Dim dataSet = New DataSetLibrary.OshiraseJohoIchiranDataSet()
                    '元データセットを返却されうるデータを含んだデータセットにマージ
                    dataSet.Merge(response.DataSet, True, MissingSchemaAction.Ignore)
                    '取得したデータをローカルのトランザクションDBに設定
                    SaveOshiraseJoho(dataSet, response.UserId)
                    'サーバから返却されたデータを処理結果クラスにセット
                    SetResultOshiraseJohoIchiran(dataSet, response.UserId, oshiraseInfoResult)
                    Return True

                ' UpdateKidokuJoho marks the notices in the oshiraseNoList field, so this process
                ' needs an instance made with the list constructor.
                Case ProcessName.OshiraseKidokuJouhouKoushin
                    Dim oshiraseKidokuResult As ResultClass.OshiraseKidokuResult = CType(baseResultClass, ResultClass.OshiraseKidokuResult)
                    'サーバから返却されたデータをデータセットにセット
                    Dim dataSet = New DataSetLibrary.OshiraseKidokuJohoKoshinDataSet()
                    '元データセットを返却されうるデータを含んだデータセットにセット
                    dataSet.Merge(response.DataSet, True, MissingSchemaAction.Ignore)
                    'ローカルのお知らせ既読フラグを更新
                    UpdateKidokuJoho(dataSet, oshiraseNoList, response.UserId)
                    ' The common result info is set only after the local read flags have been
                    ' written.
                    SetResultUpdateOshiraseKidokuJoho(dataSet, oshiraseKidokuResult)
                    Return True

                ' SaveOshiraseTempFile decodes the Base64 file, writes it to disk and returns the
                ' bytes; it returns Nothing when the code is not 0001 or the file column is null.
                ' SetResultGetOshiraseTempFile wraps the bytes in a stream only on Success.
                Case ProcessName.OshiraseTempuFileDownload
                    Dim oshiraseTempFileResult As ResultClass.OshiraseTempFileResult = CType(baseResultClass, ResultClass.OshiraseTempFileResult)
                    'サーバから返却されたデータをデータセットにセット
                    Dim dataSet = New DataSetLibrary.OshiraseTenpuFileDownloadDataSet()
                    '元データセットを返却されうるデータを含んだデータセットにマージ
                    dataSet.Merge(response.DataSet, True, MissingSchemaAction.Ignore)
                    'お知らせ添付ファイルデータ取得
                    Dim fileData() As Byte = SaveOshiraseTempFile(dataSet, oshiraseNo, koshinNichiji, tempFileNo)
                    'サーバから返却されたデータを処理結果クラスに設定
                    SetResultGetOshiraseTempFile(dataSet, fileData, oshiraseTempFileResult)
                    Return True

                ' These four processes share one result type and one typed DataSet; they are
                ' handled the same way and differ only in what the server put in
                ' DownloadFileJouhou.
                Case ProcessName.SeikyuuJouhouTeigiFileShutoku, _
                     ProcessName.ManualIchiranShutoku, _
                     ProcessName.ManualFileDownload, _
                     ProcessName.KoushinFileDownload
                    ' The cast accepts a ShiteiFileDownloadResult for any of the four processes
                    ' above.
                    Dim shiteiFileDownloadResult As ResultClass.ShiteiFileDownloadResult = CType(baseResultClass, ResultClass.ShiteiFileDownloadResult)
                    'サーバから返却されたデータをデータセットにセット
                    Dim dataSet = New DataSetLibrary.ShiteiFileDownloadDataSet()
                    '元データセットを返却されうるデータを含んだデータセットにマージ
                    dataSet.Merge(response.DataSet, True, MissingSchemaAction.Ignore)
                    'サーバから返却されたデータを処理結果クラスにセット
                    SetResultGetShiteiFile(dataSet, shiteiFileDownloadResult)
                    Return True
                ' Only this branch leads on to Return False; every handled case returns inside its
                ' own block.
                Case Else
                    ' DO NOTHING
            End Select
        Catch ex As DataAccessException
            ' Rethrows DataAccessException as is, so it is not wrapped a second time.
            Throw ex
        Catch ex As InvalidCastException
            ' The cast failure goes in as the inner exception, so the failing type conversion can
            ' still be seen.
            Throw New DataAccessException("返却情報の型の変換に失敗しました", ex, False)
        End Try
        ' Reached only through Case Else, that is, for a process this class does not handle and a
        ' reply that is not cancelled.
        Return False

    End Function

    ''' <summary>
    ''' 処理結果情報の行の内容を共通項目クラスにセットする。
    ''' </summary>
    ''' <param name="dataRow">処理結果情報の行</param>
    ''' <param name="resultClass">Webサービスの返却データをセットする処理結果クラス</param>
    ''' <remarks></remarks>
    Private Shared Sub SetCommonResultInfo(ByVal dataRow As DataRow, ByVal resultClass As ResultClass.CommonResult)

        ' The columns are read by position: 0 is the result code, 1 the message ID and 2 the
        ' message. Null cells in 1 and 2 leave the locals as Nothing.
        Dim resultCode As String = dataRow(0).ToString
        Dim messageId As String = Nothing
        Dim message As String = Nothing
        If Not dataRow.IsNull(1) Then
            messageId = dataRow(1).ToString
        End If
        If Not dataRow.IsNull(2) Then
            message = dataRow(2).ToString
        End If

        ' 0001 gives Success, and 0002 or 0003 give Error. Any other code leaves
        ' resultClass.result at whatever value it already had, while the message fields below are
        ' still overwritten.
        Select Case resultCode
            Case "0001"
                resultClass.result = [Enum].Result.Success
            Case "0002" 'API利用者エラー
                resultClass.result = [Enum].Result.Error
            Case "0003" '機能エラー
                resultClass.result = [Enum].Result.Error
            Case Else
                'DO NOTHING
        End Select

        ' Both message fields are assigned every time, so a null cell clears any earlier message
        ' to Nothing.
        resultClass.messageId = messageId
        resultClass.message = message

    End Sub
    ''' <summary>
    ''' Base64文字列をストリームに変換する
    ''' </summary>
    ''' <param name="strBase64">Base64</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ConvertStreamFromBase64(ByVal strBase64 As String) As IO.MemoryStream

        ' The whole decoded byte array is held in memory, and the new stream starts at position 0.
        ' Text that is not valid Base64 throws FormatException, and SetResponseDataToResultClass
        ' does not catch it.
        Return New IO.MemoryStream(Convert.FromBase64String(strBase64))

    End Function

    ''' <summary>
    ''' データセットの内容を証明書登録解除クラスにセットする。
    ''' </summary>
    ''' <param name="ShomeiSoshinTorisageDataSet">証明書登録解除データセット</param>
    ''' <param name="resultClass">証明書登録解除クラス</param>
    ''' <remarks></remarks>
    Private Shared Sub SetResultCancelShomeiSoshin(ByVal ShomeiSoshinTorisageDataSet As DataSetLibrary.ShomeiSoshinTorisageDataSet, ByVal resultClass As ResultClass.ShomeiTorikeshiResult)
        'データセットの内容を処理結果クラスにセット
        SetCommonResultInfo(ShomeiSoshinTorisageDataSet.ShoriKekkaJouhou(0), resultClass)
        ' Only on Success is the first SeikyuuJouhou row's delivery number copied; any later rows
        ' in that table are ignored.
        If resultClass.result = [Enum].Result.Success Then
            '請求単位での処理の場合、登録解除対象とした請求情報を結果に設定する
            resultClass.totatsuNo = ShomeiSoshinTorisageDataSet.SeikyuuJouhou(0).ToutatsuBangou
        End If
    End Sub

    ''' <summary>
    ''' データセットの内容を処理結果クラスにセットする
    ''' </summary>
    ''' <param name="shomeiSoshinStatusShutokuDataSet">データセット</param>
    ''' <param name="resultClass">処理結果クラス</param>
    ''' <remarks></remarks>
    Private Shared Sub SetResultGetShomeiStatus(ByVal shomeiSoshinStatusShutokuDataSet As DataSetLibrary.ShomeiSoshinStatusShutokuDataSet, ByVal resultClass As ResultClass.ShomeiStatusResult)
        'データセットの内容を処理結果クラスにセット
        SetCommonResultInfo(shomeiSoshinStatusShutokuDataSet.ShoriKekkaJouhou(0), resultClass)

        ' Builds one SeikyuInfo per SeikyuuJouhou row, in table order, and only when the common
        ' code is Success.
        If resultClass.result = [Enum].Result.Success Then
            '処理対象の請求情報一覧を作成
            Dim seikyuInfoList As New List(Of ResultClass.SeikyuInfo)
            ' The typed rows are read through their strongly typed properties, so the status codes
            ' and names are copied as given.
            For Each seikyuuInfo As DataSetLibrary.ShomeiSoshinStatusShutokuDataSet.SeikyuuJouhouRow In shomeiSoshinStatusShutokuDataSet.SeikyuuJouhou
                Dim seikyu As New ResultClass.SeikyuInfo
                seikyu.totatsuNo = seikyuuInfo.ToutatsuBangou
                seikyu.shoriTaishoNengetsu = seikyuuInfo.ShoriTaishouNengetsu
                seikyu.kihonStatusCode = seikyuuInfo.KihonStatusCode
                seikyu.kihonStatusName = seikyuuInfo.KihonStatusMei
                seikyu.subStatusCode = seikyuuInfo.SubStatusCode
                seikyu.subStatusName = seikyuuInfo.SubStatusMei
                'エラー時
                If String.IsNullOrEmpty(seikyuuInfo.ToutatsuErrorMessageID) = False Then
                    seikyu.formErrorMessageId = seikyuuInfo.ToutatsuErrorMessageID
                End If
                If String.IsNullOrEmpty(seikyuuInfo.ToutatsuErrorMessage) = False Then
                    ' A literal "\n" sequence in the server message becomes a CR LF line
                    ' break.
                    seikyu.formErrorMessage = seikyuuInfo.ToutatsuErrorMessage.Replace("\n", vbCrLf)
                End If
                '処理対象請求情報一覧作成
                seikyuInfoList.Add(seikyu)
            Next

            ' With zero rows, seikyuInfoList is left unassigned rather than given an empty list,
            ' so callers see its prior value.
            If seikyuInfoList.Count <> 0 Then
                resultClass.seikyuInfoList = seikyuInfoList
            End If
        End If
    End Sub

    ''' <summary>
    ''' データセットの内容をXMLの内容に置き換えて、処理結果クラスにセットする
    ''' </summary>
    ''' <param name="shomeiSoshinTenkenKekkaShutokuDataSet">電子証明書送信点検結果取得データセット</param>
    ''' <param name="resultClass">電子証明書送信点検結果取得_処理結果</param>
    ''' <remarks></remarks>
    Private Shared Sub SetResultGetShomeiSoshinTenkenKekka(ByVal shomeiSoshinTenkenKekkaShutokuDataSet As DataSetLibrary.ShomeiSoshinTenkenKekkaShutokuDataSet, ByVal resultClass As ResultClass.ShomeiTenkenResult)
        'データセットの内容を処理結果クラスにセット
        SetCommonResultInfo(shomeiSoshinTenkenKekkaShutokuDataSet.ShoriKekkaJouhou(0), resultClass)

        'データがある場合、取得
        If resultClass.result = [Enum].Result.Success Then
            ' Only the first ShomeiTenkenKekkaJouhou row is used; its Base64 file becomes a
            ' MemoryStream and its file name is copied alongside it.
            If shomeiSoshinTenkenKekkaShutokuDataSet.ShomeiTenkenKekkaJouhou.Rows.Count <> 0 Then
                resultClass.tenkenKekka = ConvertStreamFromBase64(shomeiSoshinTenkenKekkaShutokuDataSet.ShomeiTenkenKekkaJouhou(0).ShomeiTenkenKekkaFile)
                resultClass.tenkenKekkaFileName = shomeiSoshinTenkenKekkaShutokuDataSet.ShomeiTenkenKekkaJouhou(0).ShomeiTenkenKekkaFileName
            End If
        End If

    End Sub

    ''' <summary>
    ''' データセットの内容をXMLの内容に置き換えて、処理結果クラスにセットする
    ''' </summary>
    ''' <param name="shomeiSoshinTorikeshiKekkaShutokuDataSet">電子証明書送信取消結果取得データセット</param>
    ''' <param name="resultClass">電子証明書送信取消結果取得_処理結果</param>
    ''' <remarks></remarks>
    Private Shared Sub SetResultGetShomeiSoshinTorikeshiKekka(ByVal shomeiSoshinTorikeshiKekkaShutokuDataSet As DataSetLibrary.ShomeiSoshinTorikeshiKekkaShutokuDataSet, ByVal resultClass As ResultClass.ShomeiTorikeshiKekkaResult)
        'データセットの内容を処理結果クラスにセット
        SetCommonResultInfo(shomeiSoshinTorikeshiKekkaShutokuDataSet.ShoriKekkaJouhou(0), resultClass)

        'データがある場合、取得
        If resultClass.result = [Enum].Result.Success Then
            ' Runs only on Success with at least one result row; each row becomes one
            ' TorikeshiKekkaInfo, in table order.
            If shomeiSoshinTorikeshiKekkaShutokuDataSet.ShomeiTorikeshiKekkaJouhou.Rows.Count <> 0 Then
                '登録解除結果情報一覧を作成
                Dim torikeshiKekkaInfoList As New List(Of ResultClass.TorikeshiKekkaInfo)
                For Each torikeshiKekkaInfo As DataSetLibrary.ShomeiSoshinTorikeshiKekkaShutokuDataSet.ShomeiTorikeshiKekkaJouhouRow In shomeiSoshinTorikeshiKekkaShutokuDataSet.ShomeiTorikeshiKekkaJouhou
                    Dim torikeshiKekkaInfoDataClass As New ResultClass.TorikeshiKekkaInfo
                    torikeshiKekkaInfoDataClass.torikeshiTotatsuNo = torikeshiKekkaInfo.TorikeshiToutatsuBangou
                    ' Only the exact string 1 gives True; 0, an empty string or any other value
                    ' gives False.
                    Select Case torikeshiKekkaInfo.ShomeiTorikeshiKekkaFlag
                        Case "1"
                            torikeshiKekkaInfoDataClass.torikeshiKekkaFlag = True
                        Case Else
                            torikeshiKekkaInfoDataClass.torikeshiKekkaFlag = False
                    End Select

                    ' The file name and the decoded file are set separately, each only when its
                    ' source string is non-empty, so a row can carry a name with no file or a file
                    ' with no name.
                    If String.IsNullOrEmpty(torikeshiKekkaInfo.ShomeiTorikeshiKekkaFileName) = False Then
                        torikeshiKekkaInfoDataClass.torikeshiKekkaFileName = torikeshiKekkaInfo.ShomeiTorikeshiKekkaFileName
                    End If

                    If String.IsNullOrEmpty(torikeshiKekkaInfo.ShomeiTorikeshiKekkaFile) = False Then
                        torikeshiKekkaInfoDataClass.torikeshiKekka = ConvertStreamFromBase64(torikeshiKekkaInfo.ShomeiTorikeshiKekkaFile)
                    End If

                    '登録解除結果情報一覧作成
                    torikeshiKekkaInfoList.Add(torikeshiKekkaInfoDataClass)
                Next
                ' The list holds one entry per row counted above.
                If torikeshiKekkaInfoList.Count <> 0 Then
                    resultClass.torikeshiKekkaInfoList = torikeshiKekkaInfoList
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' データセットの内容をXMLの内容に置き換えて、処理結果クラスにセットする
    ''' </summary>
    ''' <param name="tsuchiBunshoIchiranShutokuDataSet">通知文書一覧取得データセット</param>
    ''' <param name="resultClass">通知文書一覧取得_処理結果</param>
    ''' <remarks></remarks>
    Private Shared Sub SetResultGetTsuchiBunshoIchiran(ByVal tsuchiBunshoIchiranShutokuDataSet As DataSetLibrary.TsuchiBunshoIchiranShutokuDataSet, ByVal resultClass As ResultClass.TsuchiBunshoListResult)
        'データセットの内容を処理結果クラスにセット
        SetCommonResultInfo(tsuchiBunshoIchiranShutokuDataSet.ShoriKekkaJouhou(0), resultClass)

        '通知文書情報一覧を作成
        Dim tsuchiBunshoInfoList As New List(Of ResultClass.TsuchiBunshoInfo)
        ' Unlike the other handlers, this mapping does not test the result code; an error reply
        ' with no rows simply leaves tsuchiBunshoInfoList unassigned.
        For Each tsuchiBunshoInfo As DataSetLibrary.TsuchiBunshoIchiranShutokuDataSet.TsuuchiBunshoJouhouRow In tsuchiBunshoIchiranShutokuDataSet.TsuuchiBunshoJouhou
            Dim tsuchiBunshoInfoDataClass As New ResultClass.TsuchiBunshoInfo
            tsuchiBunshoInfoDataClass.tsuchiBunshoNo = tsuchiBunshoInfo.TsuuchiBunshoBangou
            tsuchiBunshoInfoDataClass.tsuchiBunshoName = tsuchiBunshoInfo.ShoruiMei
            tsuchiBunshoInfoDataClass.shoriTaishoNengetsu = tsuchiBunshoInfo.ShoriTaishouNengetsu
            tsuchiBunshoInfoDataClass.dataType = tsuchiBunshoInfo.DataTypeMei
            tsuchiBunshoInfoDataClass.juryoKakuninStatusCode = tsuchiBunshoInfo.JuryouKakuninJoutaiCode
            ' The status name is optional; a null cell leaves the field at its default, while the
            ' status code is copied without a check.
            If tsuchiBunshoInfo.IsJuryouKakuninJoutaiMeiNull = False Then
                tsuchiBunshoInfoDataClass.juryoKakuninStatusName = tsuchiBunshoInfo.JuryouKakuninJoutaiMei
            End If
            ' The issue time must be exactly 14 digits laid out as year, month, day, hour, minute
            ' and second; any other shape throws FormatException. Passing Nothing as the provider
            ' makes ParseExact use the current culture.
            tsuchiBunshoInfoDataClass.shokuinHakkoNichiji = Date.ParseExact(tsuchiBunshoInfo.ShokuinHakkouNichiji, "yyyyMMddHHmmss", Nothing)
            ' The confirmation time is optional: a null or blank value leaves juryoKakuninNichiji
            ' unset, and anything else is parsed with the same 14-digit format.
            If tsuchiBunshoInfo.IsJuryouKakuninNichijiNull = False AndAlso String.IsNullOrWhiteSpace(tsuchiBunshoInfo.JuryouKakuninNichiji) = False Then
                tsuchiBunshoInfoDataClass.juryoKakuninNichiji = Date.ParseExact(tsuchiBunshoInfo.JuryouKakuninNichiji, "yyyyMMddHHmmss", Nothing)
            End If
            '通知文書情報一覧作成
            tsuchiBunshoInfoList.Add(tsuchiBunshoInfoDataClass)
        Next
        If tsuchiBunshoInfoList.Count <> 0 Then
            resultClass.tsuchiBunshoInfoList = tsuchiBunshoInfoList
        End If
    End Sub

    ''' <summary>
    ''' データセットの内容をXMLの内容に置き換えて、処理結果クラスにセットする
    ''' </summary>
    ''' <param name="tsuchiBunshoFileDownloadDataSet">通知文書ファイル取得データセット</param>
    ''' <param name="resultClass">通知文書ファイル取得_処理結果</param>
    ''' <remarks></remarks>
    Private Shared Sub SetResultGetTsuchiBunshoFile(ByVal tsuchiBunshoFileDownloadDataSet As DataSetLibrary.TsuchiBunshoFileDownloadDataSet, ByVal resultClass As ResultClass.TsuchiBunshoFileResult)
        'データセットの内容を処理結果クラスにセット
        SetCommonResultInfo(tsuchiBunshoFileDownloadDataSet.ShoriKekkaJouhou(0), resultClass)

        '通知文書ファイルデータ
        If resultClass.result = [Enum].Result.Success Then
            ' Only the first file row is read, and only when the code is Success; its Base64 text
            ' becomes a MemoryStream.
            Dim tsuchiFileRow As DataSetLibrary.TsuchiBunshoFileDownloadDataSet.TsuuchiBunshoFileJouhouRow = tsuchiBunshoFileDownloadDataSet.TsuuchiBunshoFileJouhou(0)

            '通知文書ファイル
            resultClass.tsuchiBunshoFile = ConvertStreamFromBase64(tsuchiFileRow.TsuuchiBunshoFile)
            resultClass.tsuchiBunshoFileName = tsuchiFileRow.TsuuchiBunshoFileName
        End If

    End Sub

#Region "お知らせ情報一覧取得"


    ''' <summary>
    ''' お知らせ情報一覧取得処理の結果データを
    ''' ローカルのお知らせ情報に保存する
    ''' </summary>
    ''' <param name="oshiraseJohoIchiranDataSet">お知らせ一覧取得処理結果</param>
    ''' <remarks></remarks>
    Private Shared Sub SaveOshiraseJoho(ByVal oshiraseJohoIchiranDataSet As DataSetLibrary.OshiraseJohoIchiranDataSet, ByVal loginUserId As String)

        '処理結果正常時のみ処理する
        If oshiraseJohoIchiranDataSet.ShoriKekkaJouhou(0).KekkaCode <> "0001" Then
            ' The raw result code is compared here, before SetCommonResultInfo has run; any code
            ' other than 0001 leaves the local database untouched.
            Exit Sub
        End If
        'ローカルに保存済みのお知らせ有無により、追加のみか更新・削除を行うかを切り替える
        With oshiraseJohoIchiranDataSet
            ' Holds the notices sent by the server, which are merged into the local table below.
            Dim oshirase As OshiraseJohoIchiranDataSet.OshiraseJouhouDataTable = .OshiraseJouhou
            ' The fetch timestamp from this table sets the cutoffs for expiry and new-flag aging
            ' and is stored as the user's last fetch time.
            Dim shutokuJoho As OshiraseJohoIchiranDataSet.OshiraseJouhouShutokuJouhouDataTable = .OshiraseJouhouShutokuJouhou
            '1件しか入っていないため
            Dim oshiraseJouhouShutokuNichiji As String = String.Empty
            ' The loop keeps the last row's value; with no rows the timestamp stays String.Empty.
            For Each oshiraseShutoku As OshiraseJohoIchiranDataSet.OshiraseJouhouShutokuJouhouRow In shutokuJoho
                oshiraseJouhouShutokuNichiji = oshiraseShutoku.OshiraseJouhouShutokuNichiji
            Next

            ' A fresh DataSet and adapter are used per call, so only this user's rows are loaded
            ' and nothing is shared with SetResultOshiraseJohoIchiran.
            Dim transactionDataSet As New TransactionDataSet
            Dim oshiraseAdapter As New OshiraseDataTableAdapter

            ' FillByUserId returns the number of local rows loaded for the user; 0 marks the
            ' user's first fetch.
            Dim rowUpdateCount = oshiraseAdapter.FillByUserId(transactionDataSet.OshiraseJoho, loginUserId)
            ' With existing rows, the branch updates or adds each server notice, deletes those
            ' named in OshiraseSakujoJouhou, then deletes notices whose display period has expired
            ' and ages new or updated flags. With no rows, it only inserts.
            If rowUpdateCount >= 1 Then
                '取得できた場合
                Dim userCodeOneDeleted As Boolean = False
                ' Rows deleted earlier in this loop are skipped by later Select calls, because
                ' Select leaves out rows in the Deleted state.
                For Each oshiraseServer As OshiraseJohoIchiranDataSet.OshiraseJouhouRow In oshirase
                    ' Rows from a server notice with user code "1" are stored with
                    ' KoshinUserCode "1". Every such stored row is deleted once, at the first
                    ' such server notice. Select does not return deleted rows, so the lookup
                    ' below then finds no match and the server row is added as a new row.
                    If oshiraseServer.IsShiteiUserCodeNull = False AndAlso oshiraseServer.ShiteiUserCode = "1" AndAlso Not userCodeOneDeleted Then
                        ' Delete only marks the rows as Deleted; they are removed from the
                        ' database by the adapter Update below.
                        DeleteTsuchibunshoMishutokuOshirase(transactionDataSet.OshiraseJoho, oshiraseServer, loginUserId)
                        ' The flag keeps a second notice with user code 1 from running the bulk
                        ' deletion again, which would remove rows added earlier in this same loop.
                        userCodeOneDeleted = True
                    End If
                    '更新するか判定したいお知らせ番号にマッチするか確認
                    Dim checkSql = transactionDataSet.OshiraseJoho.OshiraseNoColumn.ColumnName & " = '" & oshiraseServer.OshiraseBangou & "'"
                    'お知らせ情報マスタ上の該当行取得
                    Dim rowOshiraseLocalData = DirectCast(transactionDataSet.OshiraseJoho.Select(checkSql), TransactionDataSet.OshiraseJohoRow())
                    ' Every local row with the same notice number goes to
                    ' UpdateCliantOshiraseByServer; with no match, a new row is built from the
                    ' server row and added.
                    If rowOshiraseLocalData.Length >= 1 Then
                        '更新対象
                        UpdateCliantOshiraseByServer(rowOshiraseLocalData, oshiraseServer)
                    Else
                        'ローカル上に該当するお知らせが無ければ追加処理
                        transactionDataSet.OshiraseJoho.AddOshiraseJohoRow(CreateT02OshiraseRowByServer(oshiraseServer, transactionDataSet.OshiraseJoho.NewOshiraseJohoRow))
                    End If
                Next

                '削除対象情報に対する処理
                For Each oshiraseSakujo As OshiraseJohoIchiranDataSet.OshiraseSakujoJouhouRow In oshiraseJohoIchiranDataSet.OshiraseSakujoJouhou.Rows
                    ' OshiraseSakujoJouhou lists the notice numbers the server wants removed; each
                    ' matching local row and its attachment folder are deleted.
                    Dim checkSql = transactionDataSet.OshiraseJoho.OshiraseNoColumn.ColumnName & " = '" & oshiraseSakujo.OshiraseBangou & "'"
                    'お知らせ情報マスタ上の該当行取得
                    Dim rowOshiraseLocalData = DirectCast(transactionDataSet.OshiraseJoho.Select(checkSql), TransactionDataSet.OshiraseJohoRow())
                    ' Numbers in the list that are not held locally match no rows and are skipped.
                    For Each row In rowOshiraseLocalData
                        ' The notice number is read before Delete, because reading current values
                        ' of a row in the Deleted state throws DeletedRowInaccessibleException.
                        Dim oshiraseBango = row.OshiraseNo
                        row.Delete()
                        DeleteTenpuFile(oshiraseBango)
                    Next
                Next

                '定時期間切れのお知らせは削除
                DeleteTeijikigengireOshirase(transactionDataSet.OshiraseJoho, oshiraseJouhouShutokuNichiji)

                '新着情報更新
                UpdateShinchakuJouhouFlag(transactionDataSet.OshiraseJoho, oshiraseJouhouShutokuNichiji)

            Else
                '取得できない場合
                For Each oshiraseServer As OshiraseJohoIchiranDataSet.OshiraseJouhouRow In oshirase.Rows
                    ' The first fetch passes shokaiShutokuFlag True, so notices with kubun 03 are
                    ' stored as read. The expiry and new-flag steps are not run in this branch.
                    transactionDataSet.OshiraseJoho.AddOshiraseJohoRow(CreateT02OshiraseRowByServer(oshiraseServer, transactionDataSet.OshiraseJoho.NewOshiraseJohoRow, True))
                Next
            End If
            ' One Update call writes all added, modified and deleted rows of the user. The fetch
            ' time is then recorded through UpdateOshiraseInfo, on the same DataSet.
            oshiraseAdapter.Update(transactionDataSet.OshiraseJoho, loginUserId)
            'お知らせ取得情報更新
            UpdateOshiraseInfo(transactionDataSet.OshiraseShutokuJoho, loginUserId, oshiraseJouhouShutokuNichiji)

        End With

    End Sub

    ''' <summary>
    ''' お知らせ情報一覧取得処理の結果データを処理結果クラスにセットする。
    ''' </summary>
    ''' <param name="oshiraseJohoIchiranDataSet">お知らせ一覧取得処理結果</param>
    ''' <remarks></remarks>
    Private Sub SetResultOshiraseJohoIchiran(ByVal oshiraseJohoIchiranDataSet As DataSetLibrary.OshiraseJohoIchiranDataSet, ByVal userId As String, ByVal resultClass As ResultClass.OshiraseInfoResult)
        'データセットの内容を処理結果クラスにセット
        SetCommonResultInfo(oshiraseJohoIchiranDataSet.ShoriKekkaJouhou(0), resultClass)
        ' The user ID is set whatever the result code is.
        resultClass.soshinSakiUserId = userId
        '処理結果正常時のみ処理する
        If resultClass.result = [Enum].Result.Success Then
            ' Reads back from the local database what SaveOshiraseJoho has just saved, not the
            ' server reply.
            Dim transactionDataSet As New TransactionDataSet
            Dim oshiraseAdapter As New OshiraseDataTableAdapter

            ' When the user has no local rows, oshiraseInfoList is left unassigned.
            Dim rowUpdateCount = oshiraseAdapter.FillByUserId(transactionDataSet.OshiraseJoho, userId)
            If rowUpdateCount >= 1 Then
                '取得できた場合
                Dim rowsOshiraseJoho As TransactionDataSet.OshiraseJohoRow()
                ' Without an office filter, Select with no arguments returns every row loaded for
                ' the user.
                If jigyoshoNo Is Nothing Then

                    rowsOshiraseJoho = transactionDataSet.OshiraseJoho.Select
                Else
                    'パラメータ指定した事業所Noのデータを取得
                    Dim checkSql = transactionDataSet.OshiraseJoho.JigyoshoNoColumn.ColumnName & " = '" & jigyoshoNo & "'"
                    'お知らせ情報マスタ上の該当行取得
                    rowsOshiraseJoho = DirectCast(transactionDataSet.OshiraseJoho.Select(checkSql), TransactionDataSet.OshiraseJohoRow())
                End If

                'お知らせ情報リストの設定
                If rowsOshiraseJoho.Length <> 0 Then
                    ' An empty selection, for example when no row matches the office filter,
                    ' leaves oshiraseInfoList unassigned.
                    resultClass.oshiraseInfoList = SetOshiraseInfoFromLocal(rowsOshiraseJoho, resultClass)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 選択されたローカルデータをお知らせ情報リストに変換する
    ''' </summary>
    ''' <param name="selectRows">ローカルデータ</param>
    ''' <returns>お知らせ情報リスト</returns>
    ''' <remarks></remarks>
    Private Function SetOshiraseInfoFromLocal(ByVal selectRows As TransactionDataSet.OshiraseJohoRow(), ByVal resultClass As ResultClass.OshiraseInfoResult) As List(Of ResultClass.OshiraseInfo)
        ' Builds one OshiraseInfo per selected row, in the order Select returned them.
        Dim oshiraseInfoList As New List(Of ResultClass.OshiraseInfo)
        '指定された行数分、繰り返し該当行の値でお知らせ情報をセット
        For Each row As TransactionDataSet.OshiraseJohoRow In selectRows
            Dim oshiraseInfo As New ResultClass.OshiraseInfo

            oshiraseInfo.oshiraseNo = row.OshiraseNo
            oshiraseInfo.title = row.Title
            oshiraseInfo.oshiraseNaiyo = row.OshiraseNaiyo
            ' Both the display time and the update time must be 14-digit yyyyMMddHHmmss strings;
            ' any other stored value throws FormatException.
            oshiraseInfo.updateTimeForDisplay = Date.ParseExact(row.HyojiKoshinNichiji, "yyyyMMddHHmmss", Nothing)
            oshiraseInfo.updateTime = Date.ParseExact(row.KoshinNichiji, "yyyyMMddHHmmss", Nothing)
            oshiraseInfo.oshiraseCategoryCode = row.OshiraseCategoryCode
            oshiraseInfo.oshiraseCategoryName = row.OshiraseCategoryMei
            oshiraseInfo.oshiraseSubCategoryName = row.OshiraseSubCategoryMei
            ' 0 maps to Normal, 1 to New and 2 to ReNew; any other value leaves shinchakuJohoFlag
            ' at the class default.
            Select Case row.ShinchakuJohoFlag
                Case CStr(0)
                    oshiraseInfo.shinchakuJohoFlag = [Enum].ShinchakuFlag.Normal
                Case CStr(1)
                    oshiraseInfo.shinchakuJohoFlag = [Enum].ShinchakuFlag.[New]
                Case CStr(2)
                    oshiraseInfo.shinchakuJohoFlag = [Enum].ShinchakuFlag.ReNew
                Case Else
                    'DO NOTHING
            End Select
            ' Only 0 and 1 are mapped; any other value leaves sagyoIraiFlag at its default.
            Select Case row.SagyoIraiFlag
                Case "0"
                    oshiraseInfo.sagyoIraiFlag = False
                Case "1"
                    oshiraseInfo.sagyoIraiFlag = True
            End Select
            ' Any value other than 1, including a blank, counts as unread.
            Select Case row.KidokuFlag
                Case "0"
                    oshiraseInfo.kidokuFlag = False
                Case "1"
                    oshiraseInfo.kidokuFlag = True
                Case Else
                    oshiraseInfo.kidokuFlag = False
            End Select
            ' The display period bounds are stored as 8-digit yyyyMMdd strings and parsed as dates
            ' at midnight.
            oshiraseInfo.teijiStartDate = Date.ParseExact(row.TeijiKaishibi, "yyyyMMdd", Nothing)
            oshiraseInfo.teijiEndDate = Date.ParseExact(row.TeijiShuryobi, "yyyyMMdd", Nothing)
            ' The office number is copied only when not blank, so notices addressed to no office
            ' leave soshinSakiJigyoshoNo unset.
            If String.IsNullOrWhiteSpace(row.JigyoshoNo) = False Then
                oshiraseInfo.soshinSakiJigyoshoNo = row.JigyoshoNo
            End If
            ' There are up to five attachment slots. fileNo is the slot number, not the position
            ' in the list: if slot 2 is blank and slots 1 and 3 are filled, the list holds fileNo
            ' 1 and 3.
            Dim tempList As New List(Of ResultClass.TempFileInfo)
            If String.IsNullOrWhiteSpace(row.TenpuFileMei1) = False Then
                Dim temp As New ResultClass.TempFileInfo
                temp.fileNo = 1
                temp.fileName = row.TenpuFileMei1
                temp.fileSize = row.TenpuFileSize1
                tempList.Add(temp)
            End If
            If String.IsNullOrWhiteSpace(row.TenpuFileMei2) = False Then
                Dim temp As New ResultClass.TempFileInfo
                temp.fileNo = 2
                temp.fileName = row.TenpuFileMei2
                temp.fileSize = row.TenpuFileSize2
                tempList.Add(temp)
            End If
            If String.IsNullOrWhiteSpace(row.TenpuFileMei3) = False Then
                Dim temp As New ResultClass.TempFileInfo
                temp.fileNo = 3
                temp.fileName = row.TenpuFileMei3
                temp.fileSize = row.TenpuFileSize3
                tempList.Add(temp)
            End If
            If String.IsNullOrWhiteSpace(row.TenpuFileMei4) = False Then
                Dim temp As New ResultClass.TempFileInfo
                temp.fileNo = 4
                temp.fileName = row.TenpuFileMei4
                temp.fileSize = row.TenpuFileSize4
                tempList.Add(temp)
            End If
            If String.IsNullOrWhiteSpace(row.TenpuFileMei5) = False Then
                Dim temp As New ResultClass.TempFileInfo
                temp.fileNo = 5
                temp.fileName = row.TenpuFileMei5
                temp.fileSize = row.TenpuFileSize5
                tempList.Add(temp)
            End If
            ' A notice without attachments leaves tempFileInfoList unassigned rather than empty.
            If tempList.Count <> 0 Then
                oshiraseInfo.tempFileInfoList = tempList
            End If
            oshiraseInfoList.Add(oshiraseInfo)
        Next
        ' The list can be empty only if selectRows was empty; the only caller passes a non-empty
        ' array.
        Return oshiraseInfoList
    End Function

    ''' <summary>
    ''' お知らせ既読情報更新が正常終了した場合、
    ''' ローカルの該当お知らせの既読フラグを更新する
    ''' </summary>
    ''' <param name="oshiraseKidokuJohoKoshinDataSet">お知らせ既読情報更新データセット</param>
    ''' <param name="oshiraseNoList">既読にするお知らせ番号リスト</param>
    ''' <param name="userId">ユーザID</param>
    ''' <remarks></remarks>
    Private Shared Sub UpdateKidokuJoho(ByVal oshiraseKidokuJohoKoshinDataSet As DataSetLibrary.OshiraseKidokuJohoKoshinDataSet, ByVal oshiraseNoList As List(Of String), ByVal userId As String)
        '処理結果正常時のみ処理する
        If oshiraseKidokuJohoKoshinDataSet.ShoriKekkaJouhou(0).KekkaCode = "0001" Then
            ' Runs only when the server code is 0001 and the user has local rows; otherwise
            ' nothing local changes.
            Dim transactionDataSet As New TransactionDataSet
            Dim oshiraseAdapter As New OshiraseDataTableAdapter
            If oshiraseAdapter.FillByUserId(transactionDataSet.OshiraseJoho, userId) >= 1 Then
                ' Each notice number becomes a term of the form <OshiraseNo column> = 'N1', and
                ' the terms are joined with OR.
                Dim conditionFormat As String = transactionDataSet.OshiraseJoho.OshiraseNoColumn.ColumnName & " = '{0}'"
                Dim condition As New System.Text.StringBuilder
                Dim index As Integer = 0
                ' The numbers are handled in blocks of 100, one Select per block. With 250
                ' numbers, (250 + 99) \ 100 = 3 blocks: indexes 0-99, 100-199 and 200-249. With an
                ' empty list the upper bound is -1, so no block runs, but Update is still called.
                Dim blockSize As Integer = 100
                Dim blockIndex As Integer = 0
                '一定件数ごとに条件を作成して既読フラグを更新
                For blockIndex = 0 To (oshiraseNoList.Count + blockSize - 1) \ blockSize - 1
                    ' The builder is reused, so it is cleared before each block's expression is
                    ' built.
                    condition.Clear()
                    For index = blockIndex * blockSize To (blockIndex + 1) * blockSize - 1
                        ' Stops the final, partial block at the end of the list.
                        If index >= oshiraseNoList.Count Then
                            Exit For
                        End If
                        ' The first term of a block is added without a leading OR.
                        If condition.Length = 0 Then
                            condition.Append(String.Format(conditionFormat, oshiraseNoList(index)))
                        Else
                            condition.Append(" OR " & String.Format(conditionFormat, oshiraseNoList(index)))
                        End If
                    Next
                    ' Numbers that are not in the local table match no rows and are silently
                    ' ignored.
                    Dim kidokuRows = DirectCast(transactionDataSet.OshiraseJoho.Select(condition.ToString), TransactionDataSet.OshiraseJohoRow())
                    For Each kidokuRow In kidokuRows
                        ' Only sets the flag to read; this method never sets a notice back to
                        ' unread.
                        kidokuRow.KidokuFlag = "1"
                    Next
                Next
                ' Writes the changed read flags for the user in one adapter call.
                oshiraseAdapter.Update(transactionDataSet.OshiraseJoho, userId)
            End If
        End If
    End Sub

    ''' <summary>
    ''' お知らせ既読情報更新の結果データを処理結果クラスにセットする。
    ''' </summary>
    ''' <param name="oshiraseKidokuJohoKoshinDataSet">お知らせ既読情報更新データセット</param>
    ''' <param name="resultClass">お知らせ既読情報更新_処理結果</param>
    ''' <remarks></remarks>
    Private Shared Sub SetResultUpdateOshiraseKidokuJoho(ByVal oshiraseKidokuJohoKoshinDataSet As DataSetLibrary.OshiraseKidokuJohoKoshinDataSet, ByVal resultClass As ResultClass.OshiraseKidokuResult)
        'データセットの内容を処理結果クラスにセット
        SetCommonResultInfo(oshiraseKidokuJohoKoshinDataSet.ShoriKekkaJouhou(0), resultClass)
    End Sub

    ''' <summary>
    ''' サーバから返却されたお知らせ添付ファイルをローカルに保存する
    ''' </summary>
    ''' <param name="oshiraseTenpuFileDownloadDataSet">お知らせ添付ファイル返却データ</param>
    ''' <remarks></remarks>
    Private Function SaveOshiraseTempFile(ByVal oshiraseTenpuFileDownloadDataSet As DataSetLibrary.OshiraseTenpuFileDownloadDataSet, ByVal oshiraseNo As String, ByVal koushinNichiji As String, ByVal tempFileNo As Integer) As Byte()
        '処理結果正常時のみ処理する
        Dim fileData As Byte()
        ' On a code other than 0001, or a null TempFile, the function exits with fileData
        ' unassigned, so it returns Nothing and nothing is written to disk.
        If oshiraseTenpuFileDownloadDataSet.ShoriKekkaJouhou(0).KekkaCode <> "0001" OrElse oshiraseTenpuFileDownloadDataSet.OshiraseTempFileJouhou(0).IsTempFileNull Then
            Exit Function
        End If

        '返却されたデータをローカルに保存
        fileData = Convert.FromBase64String(oshiraseTenpuFileDownloadDataSet.OshiraseTempFileJouhou(0).TempFile)
        ' The path is built from the notice number, the update time, the slot number and the
        ' tenpuFileMei field; the format string is taken as given.
        FileUtil.CreateFileEnc(String.Format(ConstPath.GCstrOshiraseTenpuFile, oshiraseNo, koushinNichiji, tempFileNo.ToString, tenpuFileMei), fileData, "情報")

        Return fileData
    End Function

    ''' <summary>
    ''' お知らせ添付ファイル取得の結果を処理結果クラスにセット
    ''' </summary>
    ''' <param name="oshiraseTenpuFileDownloadDataSet"></param>
    ''' <param name="resultClass"></param>
    ''' <remarks></remarks>
    Private Shared Sub SetResultGetOshiraseTempFile(ByVal oshiraseTenpuFileDownloadDataSet As DataSetLibrary.OshiraseTenpuFileDownloadDataSet, ByVal fileData As Byte(), ByVal resultClass As ResultClass.OshiraseTempFileResult)
        '処理結果の設定
        SetCommonResultInfo(oshiraseTenpuFileDownloadDataSet.ShoriKekkaJouhou(0), resultClass)

        'データがある場合設定
        If resultClass.result = [Enum].Result.Success Then
            ' The stream wraps the bytes returned by SaveOshiraseTempFile for this same reply.
            resultClass.tempFile = New IO.MemoryStream(fileData)
        End If
    End Sub

#End Region

#Region "commonメソッド"
    ''' <summary>
    ''' サーバから返却されたお知らせの内容のうち、
    ''' 共通部分については、サーバのデータでローカルのデータを上書きする
    ''' </summary>
    ''' <param name="OshiraseRows">更新対象ローカルデータ</param>
    ''' <param name="oshiraseRowOfServer">サーバから返却された1お知らせデータ</param>
    ''' <remarks></remarks>
    Private Shared Sub UpdateCliantOshiraseByServer(ByVal OshiraseRows As TransactionDataSet.OshiraseJohoRow(), ByVal oshiraseRowOfServer As OshiraseJohoIchiranDataSet.OshiraseJouhouRow)
        ' A notice number can match more than one local row; each one is compared and updated on
        ' its own.
        For Each oshiraseLocal As TransactionDataSet.OshiraseJohoRow In OshiraseRows
            ' When both the display time and the update time match, the content is unchanged: only
            ' a server read flag of 1 is copied, and a server 0 or null never makes a local read
            ' notice unread.
            If oshiraseLocal.HyojiKoshinNichiji = oshiraseRowOfServer.HyoujiYouShiteiNichiji AndAlso oshiraseLocal.KoshinNichiji = oshiraseRowOfServer.ShiteiNichiji Then
                'サーバーデータの更新日時と、ローカルデータの更新日時が同じ場合
                '情報の更新は行わずに既読フラグのみ更新(ただしお知らせが既読の場合)
                If oshiraseRowOfServer.IsKidokuFlagNull = False AndAlso oshiraseRowOfServer.KidokuFlag = "1" Then
                    oshiraseLocal.KidokuFlag = oshiraseRowOfServer.KidokuFlag
                End If
            Else
                '情報が更新されている場合
                If oshiraseRowOfServer.ShiteiNichiji > oshiraseLocal.KoshinNichiji Then
                    '表示用日時が変わらず、サーバーが未読の場合はローカルの既読フラグを維持する
                    If Not (oshiraseRowOfServer.HyoujiYouShiteiNichiji = oshiraseLocal.HyojiKoshinNichiji _
                        AndAlso oshiraseRowOfServer.ShiteiNichiji > oshiraseLocal.KoshinNichiji _
                        AndAlso (String.IsNullOrEmpty(oshiraseRowOfServer.KidokuFlag) OrElse oshiraseRowOfServer.KidokuFlag = "0")) Then
                        '上記条件を満たしていない場合はサーバーから返ってきた内容
                        oshiraseLocal.KidokuFlag = oshiraseRowOfServer.KidokuFlag
                    End If

                    ' Reached only when the server ShiteiNichiji sorts after the local
                    ' KoshinNichiji. Both are fixed-width 14-digit strings, so string order is
                    ' time order, and an older server row changes nothing. The read flag kept
                    ' above is the local one only if the display time is unchanged and the server
                    ' flag is empty or 0. For example, a local flag of 1 stays 1 in that case, but
                    ' becomes 0 if the display time also changed.
                    oshiraseLocal.Title = oshiraseRowOfServer.Title
                    oshiraseLocal.OshiraseNaiyo = oshiraseRowOfServer.OshiraseNaiyou
                    oshiraseLocal.TeijiKaishibi = oshiraseRowOfServer.TeijiKaishibi
                    oshiraseLocal.TeijiShuryobi = oshiraseRowOfServer.TeijiShuuryoubi
                    oshiraseLocal.HyojiKoshinNichiji = oshiraseRowOfServer.HyoujiYouShiteiNichiji
                    oshiraseLocal.KoshinNichiji = oshiraseRowOfServer.ShiteiNichiji
                    oshiraseLocal.OshiraseCategoryCode = oshiraseRowOfServer.OshiraseCategoryCode
                    oshiraseLocal.OshiraseCategoryMei = oshiraseRowOfServer.OshiraseCategoryMei
                    oshiraseLocal.OshiraseSubCategoryMei = oshiraseRowOfServer.OshiraseSubCategoryMei
                    oshiraseLocal.ShinchakuJohoFlag = oshiraseRowOfServer.ShinchakuJouhouFlag
                    oshiraseLocal.SagyoIraiFlag = oshiraseRowOfServer.SagyouIraiFlag
                    oshiraseLocal.OshiraseShikibetsuKubun = oshiraseRowOfServer.OshiraseShikibetsuKubun
                    oshiraseLocal.TenpuFileMei1 = oshiraseRowOfServer.TenpuFileMei1
                    oshiraseLocal.TenpuFileMei2 = oshiraseRowOfServer.TenpuFileMei2
                    oshiraseLocal.TenpuFileMei3 = oshiraseRowOfServer.TenpuFileMei3
                    oshiraseLocal.TenpuFileMei4 = oshiraseRowOfServer.TenpuFileMei4
                    oshiraseLocal.TenpuFileMei5 = oshiraseRowOfServer.TenpuFileMei5
                    oshiraseLocal.TenpuFileSize1 = oshiraseRowOfServer.TenpuFileSize1
                    oshiraseLocal.TenpuFileSize2 = oshiraseRowOfServer.TenpuFileSize2
                    oshiraseLocal.TenpuFileSize3 = oshiraseRowOfServer.TenpuFileSize3
                    oshiraseLocal.TenpuFileSize4 = oshiraseRowOfServer.TenpuFileSize4
                    oshiraseLocal.TenpuFileSize5 = oshiraseRowOfServer.TenpuFileSize5
                    ' KoshinUserCode is overwritten from the server's user code; this column is
                    ' what DeleteTsuchibunshoMishutokuOshirase later filters on.
                    oshiraseLocal.KoshinUserCode = oshiraseRowOfServer.ShiteiUserCode
                    oshiraseLocal.JigyoshoNo = oshiraseRowOfServer.JigyoushoNo
                    ' Attachments saved under the earlier content are removed, because the
                    ' notice's attachment names and sizes were just replaced.
                    DeleteTenpuFile(oshiraseRowOfServer.OshiraseBangou)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' お知らせに紐づく添付ファイルをフォルダごと削除
    ''' </summary>
    ''' <param name="oshiraseBango"></param>
    ''' <remarks></remarks>
    Private Shared Sub DeleteTenpuFile(ByVal oshiraseBango As String)
        ' All attachments of one notice sit under one root folder keyed by the notice number, so
        ' they are removed together.
        Dim tenpuRoot As String = String.Format(ConstPath.GCstrOshiraseTenpuFileRootFolder, oshiraseBango)
        ' Deletion is tried only if the folder exists, so notices never downloaded pass through
        ' without error.
        If FileUtil.FolderExists(tenpuRoot, "情報") Then
            FileUtil.DeleteFolder(tenpuRoot, "情報")
        End If
    End Sub

    ''' <summary>
    ''' 通知文書未取得お知らせを削除(事業所情報など再度設定してやる必要があるため)
    ''' </summary>
    ''' <param name="OshiraseRows"></param>
    ''' <remarks></remarks>
    Private Shared Sub DeleteTsuchibunshoMishutokuOshirase(ByVal OshiraseRows As TransactionDataSet.OshiraseJohoDataTable, ByVal oshiraseRowOfServer As OshiraseJohoIchiranDataSet.OshiraseJouhouRow, ByVal loginUserId As String)

        ' The selection uses only KoshinUserCode = '1' across the whole local table; the server
        ' row and user ID passed in do not affect which rows go.
        Dim checkSql = OshiraseRows.KoshinUserCodeColumn.ColumnName & " = '1'"
        '削除したい通知文書情報をお知らせ情報マスタから取得
        Dim deleteRows = DirectCast(OshiraseRows.Select(checkSql), TransactionDataSet.OshiraseJohoRow())
        ' Rows already Deleted are not returned by Select, so a second call in the same pass would
        ' find nothing further.
        If deleteRows.Length >= 1 Then
            For Each deleteRow In deleteRows
                ' The number is read before Delete, because a row in the Deleted state no longer
                ' exposes its current values.
                Dim oshiraseBango = deleteRow.OshiraseNo
                deleteRow.Delete()
                'ファイル情報削除
                DeleteTenpuFile(oshiraseBango)
            Next
        End If

    End Sub

    ''' <summary>
    ''' サーバから受信したお知らせ情報から、
    ''' ローカルマスタに保存する行を作成する
    ''' </summary>
    ''' <param name="oshiraseRowOfServer">サーバから受信した情報行</param>
    ''' <param name="newOshiraseRow">作成元ローカル行</param>
    ''' <param name="shokaiShutokuFlag">初回起動処理から呼び出し時True</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function CreateT02OshiraseRowByServer(ByVal oshiraseRowOfServer As OshiraseJohoIchiranDataSet.OshiraseJouhouRow _
                                                    , ByVal newOshiraseRow As TransactionDataSet.OshiraseJohoRow _
                                                    , Optional ByVal shokaiShutokuFlag As Boolean = False) As TransactionDataSet.OshiraseJohoRow

        ' Copies every server field onto the new row, which is not yet in the table; the caller
        ' adds it with AddOshiraseJohoRow.
        newOshiraseRow.OshiraseNo = oshiraseRowOfServer.OshiraseBangou
        newOshiraseRow.Title = oshiraseRowOfServer.Title
        newOshiraseRow.OshiraseNaiyo = oshiraseRowOfServer.OshiraseNaiyou
        newOshiraseRow.TeijiKaishibi = oshiraseRowOfServer.TeijiKaishibi
        newOshiraseRow.TeijiShuryobi = oshiraseRowOfServer.TeijiShuuryoubi
        newOshiraseRow.HyojiKoshinNichiji = oshiraseRowOfServer.HyoujiYouShiteiNichiji
        newOshiraseRow.KoshinNichiji = oshiraseRowOfServer.ShiteiNichiji
        newOshiraseRow.OshiraseCategoryCode = oshiraseRowOfServer.OshiraseCategoryCode
        newOshiraseRow.OshiraseCategoryMei = oshiraseRowOfServer.OshiraseCategoryMei
        newOshiraseRow.OshiraseSubCategoryMei = oshiraseRowOfServer.OshiraseSubCategoryMei
        newOshiraseRow.ShinchakuJohoFlag = oshiraseRowOfServer.ShinchakuJouhouFlag
        newOshiraseRow.SagyoIraiFlag = oshiraseRowOfServer.SagyouIraiFlag
        ' On a first fetch, notices with kubun 03 are stored as read. Otherwise a blank server
        ' flag becomes 0 and any other value is kept, so a server row flagged 1 is added as read.
        If shokaiShutokuFlag = True AndAlso oshiraseRowOfServer.OshiraseShikibetsuKubun = "03" Then
            '通知文書の場合で初回起動時の取得の場合は既読
            newOshiraseRow.KidokuFlag = "1"
        Else
            If String.IsNullOrWhiteSpace(oshiraseRowOfServer.KidokuFlag) Then
                newOshiraseRow.KidokuFlag = "0"
            Else
                newOshiraseRow.KidokuFlag = oshiraseRowOfServer.KidokuFlag
            End If
        End If
        newOshiraseRow.OshiraseShikibetsuKubun = oshiraseRowOfServer.OshiraseShikibetsuKubun
        newOshiraseRow.TenpuFileMei1 = oshiraseRowOfServer.TenpuFileMei1
        newOshiraseRow.TenpuFileMei2 = oshiraseRowOfServer.TenpuFileMei2
        newOshiraseRow.TenpuFileMei3 = oshiraseRowOfServer.TenpuFileMei3
        newOshiraseRow.TenpuFileMei4 = oshiraseRowOfServer.TenpuFileMei4
        newOshiraseRow.TenpuFileMei5 = oshiraseRowOfServer.TenpuFileMei5
        newOshiraseRow.TenpuFileSize1 = oshiraseRowOfServer.TenpuFileSize1
        newOshiraseRow.TenpuFileSize2 = oshiraseRowOfServer.TenpuFileSize2
        newOshiraseRow.TenpuFileSize3 = oshiraseRowOfServer.TenpuFileSize3
        newOshiraseRow.TenpuFileSize4 = oshiraseRowOfServer.TenpuFileSize4
        newOshiraseRow.TenpuFileSize5 = oshiraseRowOfServer.TenpuFileSize5
        ' Server rows with user code 1 are stored with KoshinUserCode 1, which makes them targets
        ' for the bulk deletion on the next fetch.
        newOshiraseRow.KoshinUserCode = oshiraseRowOfServer.ShiteiUserCode
        newOshiraseRow.JigyoshoNo = oshiraseRowOfServer.JigyoushoNo

        ' Returns the same row object it was given, now filled in.
        Return newOshiraseRow
    End Function

    ''' <summary>
    ''' 情報一覧取得などの請求情報の処理毎に、
    ''' 定時の期間を過ぎたお知らせを削除する。
    ''' </summary>
    ''' <param name="oshiraseJoho"></param>
    ''' <param name="oshiraseJohoShutokuNichiji">処理日時</param>
    ''' <remarks></remarks>
    Private Shared Sub DeleteTeijikigengireOshirase(ByVal oshiraseJoho As TransactionDataSet.OshiraseJohoDataTable, ByVal oshiraseJohoShutokuNichiji As String)
        '基準日を取得(処理日時の365日前)
        Dim basisDate = DateAdd(DateInterval.DayOfYear, -365, Date.ParseExact(oshiraseJohoShutokuNichiji, "yyyyMMddHHmmss", Nothing)).ToString("yyyyMMdd")
        ' The cutoff is the fetch day minus 365 days, formatted yyyyMMdd, and the comparison is
        ' between 8-digit strings. An end date exactly 365 days before the fetch day is deleted
        ' because of the <= test, while one a day later is kept.
        Dim deleteTerget = oshiraseJoho.TeijiShuryobiColumn.ColumnName & " <= '" & basisDate & "'"
        ' The fetch timestamp must be a 14-digit string here; String.Empty, which results when no
        ' fetch-info row came back, throws FormatException before any row is examined.
        Dim checkRows = DirectCast(oshiraseJoho.Select(deleteTerget), TransactionDataSet.OshiraseJohoRow())
        ' Each expired notice loses both its local row and its attachment folder; the rows are
        ' removed from the database by the caller's Update.
        For Each row In checkRows
            Dim oshiraseBango = row.OshiraseNo
            row.Delete()
            DeleteTenpuFile(oshiraseBango)
        Next
    End Sub

    ''' <summary>
    ''' 取得日時の1ヶ月前より前に新着・更新となったお知らせの
    ''' 新着情報フラグを更新する
    ''' </summary>
    ''' <param name="oshiraseJoho"></param>
    ''' <param name="oshiraseJohoShutokuNichiji">処理日時</param>
    ''' <remarks></remarks>
    Private Shared Sub UpdateShinchakuJouhouFlag(ByVal oshiraseJoho As TransactionDataSet.OshiraseJohoDataTable, ByVal oshiraseJohoShutokuNichiji As String)
        '通常のお知らせの場合は開始日が1ヶ月過ぎている
        Dim basisDate = DateAdd(DateInterval.Month, -1, Date.ParseExact(oshiraseJohoShutokuNichiji, "yyyyMMddHHmmss", Nothing)).ToString("yyyyMMdd")
        ' The cutoff is the fetch time minus one calendar month, as yyyyMMdd. New notices, flag 1,
        ' whose display period starts strictly before the cutoff return to normal, 0; a start on
        ' the cutoff day itself stays new.
        Dim updateTerget = oshiraseJoho.ShinchakuJohoFlagColumn.ColumnName & " = '1' AND " & oshiraseJoho.TeijiKaishibiColumn.ColumnName & " < '" & basisDate & "'"
        Dim updateRows = DirectCast(oshiraseJoho.Select(updateTerget), TransactionDataSet.OshiraseJohoRow())

        ' Only the flag changes here; the row is written back by the caller's Update.
        For Each row In updateRows
            row.ShinchakuJohoFlag = "0"
        Next

        '更新情報については更新日時から1ヶ月が経過している場合に更新対象となる
        updateTerget = oshiraseJoho.ShinchakuJohoFlagColumn.ColumnName & " = '2' AND SUBSTRING(" & oshiraseJoho.KoshinNichijiColumn.ColumnName & ",1,8) < '" & basisDate & "'"
        ' Updated notices, flag 2, are aged using the first 8 characters of KoshinNichiji, since
        ' SUBSTRING in a DataColumn expression counts from 1. The cutoff and the strict less-than
        ' are the same as for flag 1.
        updateRows = DirectCast(oshiraseJoho.Select(updateTerget), TransactionDataSet.OshiraseJohoRow())
        For Each row In updateRows
            row.ShinchakuJohoFlag = "0"
        Next
    End Sub

    ''' <summary>
    ''' お知らせ情報の取得日時を更新する
    ''' (ユーザの取得情報が無い場合は追加する)
    ''' </summary>
    ''' <param name="oshiraseShutokuInfo">更新するデータセットのデータテーブル</param>
    ''' <param name="loginUserId">更新対象のログインユーザID</param>
    ''' <param name="oshiraseJohoShutokuNichiji">日時</param>
    ''' <remarks></remarks>
    Private Shared Sub UpdateOshiraseInfo(ByVal oshiraseShutokuInfo As TransactionDataSet.OshiraseShutokuJohoDataTable, ByVal loginUserId As String, ByVal oshiraseJohoShutokuNichiji As String)
        ' Keeps exactly one fetch-time record per user: existing rows for the user are updated,
        ' and otherwise one new row is added.
        Dim shutokuAdapter As New OshiraseShutokuTableAdapter()

        ' The table passed in comes from SaveOshiraseJoho's DataSet and holds no rows before this
        ' fill.
        Dim fillCount = shutokuAdapter.FillByUserId(oshiraseShutokuInfo, loginUserId)
        If fillCount >= 1 Then
            For Each row In oshiraseShutokuInfo.Rows
                DirectCast(row, TransactionDataSet.OshiraseShutokuJohoRow).OshiraseShutokuNichiji = oshiraseJohoShutokuNichiji
            Next
        Else
            ' The first fetch for this user creates the record, with the user ID and the 14-digit
            ' fetch time.
            Dim shutoku As TransactionDataSet.OshiraseShutokuJohoRow = oshiraseShutokuInfo.NewOshiraseShutokuJohoRow
            shutoku.userID = loginUserId
            shutoku.OshiraseShutokuNichiji = oshiraseJohoShutokuNichiji
            oshiraseShutokuInfo.AddOshiraseShutokuJohoRow(shutoku)
        End If
        ' Writes the new or changed fetch-time row for the user.
        shutokuAdapter.Update(oshiraseShutokuInfo, loginUserId)

    End Sub

    ''' <summary>
    ''' 指定ファイル取得の結果を処理結果クラスにセット
    ''' </summary>
    ''' <param name="shiteiFileDownloadDataSet"></param>
    ''' <param name="resultClass"></param>
    ''' <remarks></remarks>
    Private Shared Sub SetResultGetShiteiFile(ByVal shiteiFileDownloadDataSet As DataSetLibrary.ShiteiFileDownloadDataSet, ByVal resultClass As ResultClass.ShiteiFileDownloadResult)
        '処理結果の設定
        SetCommonResultInfo(shiteiFileDownloadDataSet.ShoriKekkaJouhou(0), resultClass)

        'データがある場合設定
        If shiteiFileDownloadDataSet.DownloadFileJouhou.Rows.Count <> 0 Then
            ' Unlike most handlers, this one does not test the result code; the file is taken
            ' whenever the first DownloadFileJouhou row has non-blank Base64 content.
            Dim downloadfile As DataSetLibrary.ShiteiFileDownloadDataSet.DownloadFileJouhouRow = shiteiFileDownloadDataSet.DownloadFileJouhou(0)
            ' A null or blank file leaves file, fileName and updateDate all unset.
            If downloadfile.IsDownloadFileNull = False AndAlso String.IsNullOrWhiteSpace(downloadfile.DownloadFile) = False Then
                resultClass.file = ConvertStreamFromBase64(downloadfile.DownloadFile)
                resultClass.fileName = downloadfile.DownloadFileMei
                ' The update time is optional; when present it must be 14 digits, or ParseExact
                ' throws FormatException.
                If String.IsNullOrWhiteSpace(downloadfile.KoushinNichiji) = False Then
                    resultClass.updateDate = Date.ParseExact(downloadfile.KoushinNichiji, "yyyyMMddHHmmss", Nothing)
                End If
            End If
        End If
    End Sub
#End Region

End Class
