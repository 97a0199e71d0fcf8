' Writes values into the linkage dictionary used by notice-related requests, reading the user's
' rows from the transaction dataset through table adapters. Each method loads the rows for one
' user ID, picks the values it needs and writes them back through NetworkLogic.SettingDictionary.
' The second and third methods return False when nothing usable was found. The attachment method
' also sets the shared OshiraseLogic.tenpuFileMei as a side effect. Missing input keys in the
' dictionary surface as DataAccessException.
Namespace LogicClass
    ''' <summary>
    ''' 連携子データの設定を行うクラス
    ''' </summary>
    Friend Class DelegateMethod
        ''' <summary>
        ''' お知らせ取得日時設定
        ''' </summary>
        ''' <param name="jigyoshoRenkeiData">事業所連携データ</param>
        ''' <param name="userID">ユーザID</param>
        ''' <returns>設定結果</returns>
        Friend Function SetOshiraseJohoShutokuNichiji(ByVal jigyoshoRenkeiData As Dictionary(Of String, String), ByVal userID As String) As Boolean
            Dim transactionDataSet As New DataSetLibrary.TransactionDataSet
            Dim result As String = String.Empty
            Dim oshiraseShutokuTableAdapter As New OshiraseShutokuTableAdapter

            ' お知らせ取得日時情報の取得
            If oshiraseShutokuTableAdapter.FillByUserId(transactionDataSet.OshiraseShutokuJoho, userID) >= 1 Then
                ' 取得した値
                result = transactionDataSet.OshiraseShutokuJoho.Item(0).OshiraseShutokuNichiji
            Else
                ' 空文字
                result = ""
            End If

            ' Only the first row's OshiraseShutokuNichiji is used when several rows exist; with no
            ' rows the key is set to an empty string.
            NetworkLogic.SettingDictionary(jigyoshoRenkeiData, "oshiraseJouhouShutokuNichiji", result)

            ' Always returns True; unlike the other two methods, it has no failure case of its
            ' own.
            Return True
        End Function

        ''' <summary>
        ''' お知らせ表示更新日時設定(計算)
        ''' </summary>
        ''' <param name="jigyoshoRenkeiData">事業所連携データ</param>
        ''' <param name="userID">ユーザID</param>
        ''' <returns>設定結果</returns>
        Friend Function SetOshiraseJohoKoshinNichiji(ByVal jigyoshoRenkeiData As Dictionary(Of String, String), ByVal userID As String) As Boolean
            ' The comma-separated notice numbers are read from kidokuTaishouOshiraseJouhouList,
            ' and a missing key throws KeyNotFoundException, which the catch turns into
            ' DataAccessException. The same key is overwritten at the end with the enriched list.
            Try
                Dim transactionDataSet As New DataSetLibrary.TransactionDataSet
                ' 既読対象お知らせ情報一覧を取得
                Dim kidokuTaishouOshiraseJouhouListKey As IList(Of String) = Split(jigyoshoRenkeiData.Item("kidokuTaishouOshiraseJouhouList"), ",")
                Dim result As New Text.StringBuilder
                Dim oshiraseJohoTableAdapter As New OshiraseDataTableAdapter

                ' お知らせ情報の取得
                If oshiraseJohoTableAdapter.FillByUserId(transactionDataSet.OshiraseJoho, userID) >= 1 Then

                    ' Each requested number is matched against OshiraseNo through a
                    ' DataTable.Select expression, and numbers with no row are dropped. For
                    ' example, input 10,11,12 where 11 has no row gives 10:<HyojiKoshinNichiji of
                    ' 10>,12:<HyojiKoshinNichiji of 12>.
                    For Each keyitem As String In kidokuTaishouOshiraseJouhouListKey
                        Dim conditions As String = transactionDataSet.OshiraseJoho.OshiraseNoColumn.ColumnName & " = " & "'" & keyitem & "'"
                        Dim filteRows() As DataSetLibrary.TransactionDataSet.OshiraseJohoRow = transactionDataSet.OshiraseJoho.Select(conditions)

                        ' 取れない場合（履歴更新など）
                        If filteRows.Length <> 0 Then
                            ' 初回のみ
                            If result.Length = 0 Then
                                ' The comma goes before every entry except the first, which is why
                                ' the builder's length is checked.
                                result.Append(keyitem & ":" & filteRows(0).HyojiKoshinNichiji)
                            Else
                                result.Append("," & keyitem & ":" & filteRows(0).HyojiKoshinNichiji)
                            End If
                        End If
                    Next
                End If

                ' 処理数が０の場合（全てのお知らせ情報が取れなかった場合）
                If result.Length = 0 Then
                    ' False when the user has no notice rows or none of the requested numbers
                    ' matched; the dictionary is then left unchanged.
                    Return False
                End If

                NetworkLogic.SettingDictionary(jigyoshoRenkeiData, "kidokuTaishouOshiraseJouhouList", result.ToString)
            Catch ex As KeyNotFoundException
                '通常ありえないこと
                Throw New DataAccessException("キーが削除されています。", ex, True)
            End Try

            Return True
        End Function

        ''' <summary>
        ''' お知らせ表示更新日時設定(キー)
        ''' </summary>
        ''' <param name="jigyoshoRenkeiData">事業所連携データ</param>
        ''' <param name="userID">ユーザID</param>
        ''' <returns>設定結果</returns>
        Friend Function SetOshiraseJohoKoshinNichijiShikibetsuKubun(ByVal jigyoshoRenkeiData As Dictionary(Of String, String),
                                                       ByVal userID As String) As Boolean
            Try
                Dim transactionDataSet As New DataSetLibrary.TransactionDataSet
                ' Both oshiraseBangou and tenpuFileBangou must be present in the dictionary; a
                ' missing one throws KeyNotFoundException, which the catch converts.
                Dim oshiraseNo As String = jigyoshoRenkeiData.Item("oshiraseBangou")
                Dim koshinNichiji As String = Nothing
                Dim shikibetsuKubun As String = Nothing
                Dim oshiraseJohoTableAdapter As New OshiraseDataTableAdapter

                ' 更新日時と識別区分の取得
                If oshiraseJohoTableAdapter.FillByUserId(transactionDataSet.OshiraseJoho, userID) >= 1 Then
                    Dim conditions As String = transactionDataSet.OshiraseJoho.OshiraseNoColumn.ColumnName & " = " & "'" & oshiraseNo & "'"
                    Dim filteRows() As DataSetLibrary.TransactionDataSet.OshiraseJohoRow = transactionDataSet.OshiraseJoho.Select(conditions)

                    ' 既読対象のお知らせ情報が取れない場合
                    If filteRows.Length = 0 Then
                        ' Fails when the notice number has no row for this user; otherwise only
                        ' the first matching row is used.
                        Return False
                    End If

                    koshinNichiji = filteRows(0).KoshinNichiji
                    shikibetsuKubun = filteRows(0).OshiraseShikibetsuKubun

                    ' The shared field is cleared before selection so that a rejected attachment
                    ' number does not leave a name from an earlier call. It is cleared only after
                    ' a matching row has been found.
                    OshiraseLogic.tenpuFileMei = Nothing
                    ' Attachment numbers "1" to "5" map to TenpuFileMei1 to TenpuFileMei5; any
                    ' other text returns False.
                    Select Case jigyoshoRenkeiData.Item("tenpuFileBangou")
                        Case "1"
                            OshiraseLogic.tenpuFileMei = filteRows(0).TenpuFileMei1
                        Case "2"
                            OshiraseLogic.tenpuFileMei = filteRows(0).TenpuFileMei2
                        Case "3"
                            OshiraseLogic.tenpuFileMei = filteRows(0).TenpuFileMei3
                        Case "4"
                            OshiraseLogic.tenpuFileMei = filteRows(0).TenpuFileMei4
                        Case "5"
                            OshiraseLogic.tenpuFileMei = filteRows(0).TenpuFileMei5
                        Case Else
                            Return False
                    End Select

                    ' An empty attachment column for the chosen number counts as failure, so True
                    ' is returned only when a non-empty file name has been set.
                    If String.IsNullOrEmpty(OshiraseLogic.tenpuFileMei) Then
                        Return False
                    End If
                Else
                    Return False
                End If

                ' Both values are written only after every check passes, so a False return leaves
                ' koushinNichiji and oshiraseShikibetsuKubun unchanged.
                NetworkLogic.SettingDictionary(jigyoshoRenkeiData, "koushinNichiji", koshinNichiji)
                NetworkLogic.SettingDictionary(jigyoshoRenkeiData, "oshiraseShikibetsuKubun", shikibetsuKubun)
            Catch ex As KeyNotFoundException
                '通常ありえないこと
                Throw New DataAccessException("キーが削除されています。", ex, True)
            End Try

            Return True
        End Function

    End Class
End Namespace
