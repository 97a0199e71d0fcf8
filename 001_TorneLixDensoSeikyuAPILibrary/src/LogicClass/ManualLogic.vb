' Supplies the manual list and individual manual files from the billing service, keeping
' downloaded manuals in a local folder. GetManualInfo downloads ManualList.csv from the manual
' directory and parses it line by line into ManualInfo objects. GetManualFile finds local files
' starting with the manual ID and sends the 14-character stamp at the end of the first name with
' the request. When a file comes back, the old local copies are deleted, the new one is stored as
' name_stamp.ext, and the stored copy is listed again and read back into the result. Both public
' methods report exceptions as Error and disable silent mode in Finally.
Imports System.IO

Namespace LogicClass
    ''' <summary>
    ''' マニュアル情報の取得を行うクラス
    ''' </summary>
    Public Class ManualLogic
        '**********************************************************
        ' 定数
        '**********************************************************
        ' ディレクトリ名
        Const DIRECTORY_NAME As String = "manual"
        ' ファイル名
        Const FILE_NAME As String = "ManualList.csv"
        ' 更新日時
        Const KOSHIN_NICHIJI As String = ""

        ''' <summary>
        ''' マニュアル情報を取得する
        ''' </summary>
        ''' <returns>マニュアル一覧の取得結果</returns>
        Public Shared Function GetManualInfo() As TorneLix.DensoSeikyuAPILibrary.ResultClass.ManualInfoResult
            Dim manualInfoResult As New TorneLix.DensoSeikyuAPILibrary.ResultClass.ManualInfoResult

            Try
                'マニュアル一覧を取得＆格納する
                SetResultGetManualInfo(FileDownloadLogic.GetShiteiFile(ProcessName.ManualIchiranShutoku,
                                       FILE_NAME, DIRECTORY_NAME, KOSHIN_NICHIJI), manualInfoResult)

            Catch ex As Exception
                manualInfoResult.result = [Enum].Result.Error
                manualInfoResult.messageId = MessageID.S1DSM0001E.ToString
                manualInfoResult.message = ErrorUtil.CallOutput(ex)
            Finally
                SilentModeManager.DisableSilentMode()
            End Try

            Return manualInfoResult

        End Function

        ''' <summary>
        ''' マニュアル一覧取得結果を結果クラスに詰める
        ''' </summary>
        ''' <param name="shiteiFileDownloadResult">指定ファイル取得結果クラス</param>
        ''' <param name="resultClass">マニュアル一覧取得結果クラス</param>
        Private Shared Sub SetResultGetManualInfo(ByVal shiteiFileDownloadResult As TorneLix.DensoSeikyuAPILibrary.ResultClass.ShiteiFileDownloadResult,
                                                  ByVal resultClass As TorneLix.DensoSeikyuAPILibrary.ResultClass.ManualInfoResult)
            With shiteiFileDownloadResult
                ' The status fields are copied first; if parsing below throws, GetManualInfo's
                ' catch overwrites them with Error, and manualInfoList stays unset.
                resultClass.result = .result
                resultClass.messageId = .messageId
                resultClass.message = .message
            End With

            If shiteiFileDownloadResult.file IsNot Nothing Then
                Dim manualInfoList As New List(Of TorneLix.DensoSeikyuAPILibrary.ResultClass.ManualInfo)

                ' The downloaded stream is decoded as Shift_JIS and disposed by this Using block.
                Using streamReader As New StreamReader(shiteiFileDownloadResult.file, System.Text.Encoding.GetEncoding("shift_jis"))
                    ' 請求サービスから送られてきたファイル内容の各行を区切り文字でsplitして
                    ' マニュアル一覧項目の配列を生成→ManualInfo クラスにつめる
                    Dim lineStrings() As String = Split(streamReader.ReadToEnd(), vbCrLf)
                    ' Lines are split on CRLF only, and fields on plain commas with no quoting.
                    ' Each line needs at least five fields: ID, name, description, update time as
                    ' yyyyMMddHHmmss, and size as an integer. A shorter line or a value that does
                    ' not parse throws.
                    For Each lineString As String In lineStrings
                        Dim splitList() As String = Split(lineString, ",")

                        Dim manualInfoData As New TorneLix.DensoSeikyuAPILibrary.ResultClass.ManualInfo
                        manualInfoData.manualId = splitList(0)
                        manualInfoData.manualName = splitList(1)
                        manualInfoData.description = splitList(2)
                        ' ParseExact requires exactly the 14-digit pattern, so a 12-digit value
                        ' throws FormatException.
                        manualInfoData.updateDate = DateTime.ParseExact(splitList(3), "yyyyMMddHHmmss", Nothing)
                        manualInfoData.fileSize = CInt(splitList(4))

                        manualInfoList.Add(manualInfoData)
                    Next
                End Using

                ' When the download returned no file, manualInfoList is not assigned and only the
                ' copied status is returned.
                resultClass.manualInfoList = manualInfoList

            End If

        End Sub

        ''' <summary>
        ''' マニュアルファイルを取得する
        ''' </summary>
        ''' <param name="manualId">マニュアルID</param>
        ''' <returns>マニュアルファイル取得の結果</returns>
        Public Shared Function GetManualFile(ByVal manualId As String) As TorneLix.DensoSeikyuAPILibrary.ResultClass.ManualDownloadResult
            Dim manualDownloadResult As New TorneLix.DensoSeikyuAPILibrary.ResultClass.ManualDownloadResult

            Try
                If Not ValidateGetManualFile(manualId, manualDownloadResult) Then
                    Return manualDownloadResult
                End If

                'マニュアルファイルが格納されているフォルダの情報を取得する
                Dim fileList As IList(Of String) = GetManualFileList(manualId)
                ' The stamp of the copy already on disk is sent as koushinNichiji; with no usable
                ' stamp, an empty string is sent.
                Dim koshinNichiji As String = GetManualKoushinNichiji(fileList)

                'マニュアルファイルを取得する
                Dim shiteiFileDownloadResult As TorneLix.DensoSeikyuAPILibrary.ResultClass.ShiteiFileDownloadResult =
                        FileDownloadLogic.GetShiteiFile(ProcessName.ManualFileDownload, manualId, DIRECTORY_NAME, koshinNichiji)

                'マニュアルファイルの保存
                SaveManualData(shiteiFileDownloadResult, fileList, manualId)

                'マニュアルファイルが格納されているフォルダの情報を再取得する
                fileList = GetManualFileList(manualId)
                ' Listing again after saving makes fileList and koshinNichiji describe the newly
                ' stored file, which SetResultGetManualFile reads back; when nothing was
                ' downloaded, they still describe the old copy.
                koshinNichiji = GetManualKoushinNichiji(fileList)

                SetResultGetManualFile(shiteiFileDownloadResult, fileList, koshinNichiji, manualId, manualDownloadResult)

            Catch ex As Exception
                manualDownloadResult.result = [Enum].Result.Error
                manualDownloadResult.messageId = MessageID.S1DSM0001E.ToString
                manualDownloadResult.message = ErrorUtil.CallOutput(ex)
            Finally
                SilentModeManager.DisableSilentMode()
            End Try

            Return manualDownloadResult

        End Function

        ''' <summary>
        ''' マニュアル取得のバリデーションチェック
        ''' </summary>
        ''' <param name="manualId">マニュアルID</param>
        ''' <param name="result">マニュアルダウンロード結果クラス</param>
        ''' <returns>チェック結果</returns>
        Private Shared Function ValidateGetManualFile(ByVal manualId As String, ByVal result As TorneLix.DensoSeikyuAPILibrary.ResultClass.ManualDownloadResult) As Boolean

            If Not SilentModeManager.CheckSilentModeData(result, False, Nothing) Then
                Return False
            End If

            If Not Validate.ValidateManualID(manualId, result) Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' すでに取得済みのマニュアルファイルの情報を取得する
        ''' </summary>
        ''' <param name="manualId">マニュアルID</param>
        ''' <returns>マニュアルファイル情報リスト</returns>
        Private Shared Function GetManualFileList(ByVal manualId As String) As IList(Of String)

            ' 取得するマニュアルのファイル名
            Dim manualFullName As String = manualId & "*"

            ' Searches ConstPath.GCstrManualFolder for names beginning with the ID; the callers
            ' use only the first entry returned.
            Return FileUtil.GetFiles(ConstPath.GCstrManualFolder, manualFullName, "情報", True)

        End Function

        ''' <summary>
        ''' マニュアルの最終更新日時をリストから取得する
        ''' </summary>
        ''' <param name="fileList">マニュアルファイル一覧情報</param>
        ''' <returns>マニュアルファイル更新日時</returns>
        Private Shared Function GetManualKoushinNichiji(ByVal fileList As IList(Of String)) As String
            Dim koshinNichiji As String = Nothing

            '更新日時の変換→不正な場合はファイルが存在しないことと同じ
            If fileList.Count = 0 Then
                koshinNichiji = ""
            Else
                ' Takes the last 14 characters of the first listed name, without its extension.
                ' For example, M01_guide_<stamp> yields the stamp. A name shorter than 14
                ' characters is returned whole by Strings.Right and then fails the parse.
                koshinNichiji = Strings.Right(Path.GetFileNameWithoutExtension(fileList(0)), 14)
                If Not DateTime.TryParseExact(koshinNichiji, "yyyyMMddHHmmss", Nothing, Nothing, Nothing) Then
                    koshinNichiji = ""
                End If
            End If

            Return koshinNichiji
        End Function

        ''' <summary>
        ''' マニュアルファイルを保存する
        ''' </summary>
        ''' <param name="shiteiFileDownloadResult">指定ファイル取得結果クラス</param>
        ''' <param name="fileList">マニュアルファイル一覧情報</param>
        ''' <param name="manualId">マニュアルID</param>
        Private Shared Sub SaveManualData(ByVal shiteiFileDownloadResult As TorneLix.DensoSeikyuAPILibrary.ResultClass.ShiteiFileDownloadResult,
                                          ByVal fileList As IList(Of String),
                                          ByVal manualId As String)

            If shiteiFileDownloadResult.file IsNot Nothing Then

                ' Every local file for this ID is deleted before the new one is written, so only
                ' the latest download remains.
                If fileList.Count > 0 Then
                    For Each fileName As String In fileList
                        FileUtil.DeleteFile(fileName, "情報")
                    Next
                End If

                Dim byteArrayFile As Byte() = Nothing
                ' Copy buffer for reading the downloaded stream into memory; the Using block
                ' disposes that stream, so later steps read the manual back from disk.
                Dim buffer(32768) As Byte     ' 32KB バッファ

                ' ストリームをbyteに変換する
                Using strReader As Stream = shiteiFileDownloadResult.file
                    Using ms As New MemoryStream
                        Do
                            Dim length As Integer = strReader.Read(buffer, 0, buffer.Length)
                            If length <= 0 Then
                                Exit Do
                            End If

                            ms.Write(buffer, 0, length)
                        Loop

                        byteArrayFile = ms.ToArray
                    End Using
                End Using

                'マニュアルファイル名
                Dim manualAllFileName As String = shiteiFileDownloadResult.fileName
                ' Comparing a DateTime with Nothing compares it with DateTime.MinValue. When
                ' updateDate is unset, the file keeps the server's name with no stamp, and the
                ' next GetManualKoushinNichiji call finds no valid stamp unless the name already
                ' ends in one.
                If shiteiFileDownloadResult.updateDate <> Nothing Then
                    ' 更新日時を取得
                    Dim manualFileId As String = shiteiFileDownloadResult.updateDate.ToString("yyyyMMddHHmmss")
                    ' 拡張子を取得
                    Dim extendFileNames As String = Path.GetExtension(manualAllFileName)
                    ' ファイル名設定（ファイル名_更新日時.拡張子）
                    manualAllFileName = Path.GetFileNameWithoutExtension(manualAllFileName) + "_" _
                                        + manualFileId + extendFileNames
                End If
                ' The final name goes through GetManualSavePath, which throws instead of writing
                ' when the name would resolve outside the manual folder.
                FileUtil.CreateFile(GetManualSavePath(manualAllFileName), byteArrayFile, "情報")

            End If
        End Sub

        ''' <summary>
        ''' マニュアルフォルダ内の保存先パスを取得する
        ''' </summary>
        ''' <param name="manualFileName">マニュアルファイル名</param>
        ''' <returns>保存先パス</returns>
        Private Shared Function GetManualSavePath(ByVal manualFileName As String) As String
            Dim savePath As String = Path.Combine(ConstPath.GCstrManualFolder, manualFileName)
            ' The folder and the combined path are both resolved to full paths; an empty folder
            ' setting means the current directory.
            Dim baseFolder As String = Path.GetFullPath(If(String.IsNullOrEmpty(ConstPath.GCstrManualFolder), ".", ConstPath.GCstrManualFolder))
            Dim basePrefix As String = baseFolder.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim fullSavePath As String = Path.GetFullPath(If(String.IsNullOrEmpty(ConstPath.GCstrManualFolder), Path.Combine(".", manualFileName), savePath))

            ' Rejects names that resolve outside the folder; the comparison ignores case. For
            ' example, folder C:\M with name ..\x.pdf resolves to C:\x.pdf, which does not start
            ' with C:\M\, so DataAccessException is thrown. The unresolved savePath is returned
            ' when the check passes.
            If Not fullSavePath.StartsWith(basePrefix, StringComparison.OrdinalIgnoreCase) Then
                Throw New DataAccessException("マニュアルファイル名が不正です。")
            End If

            Return savePath
        End Function

        ''' <summary>
        ''' 処理結果を結果クラスに設定
        ''' </summary>
        ''' <param name="shiteiFileDownloadResult">指定ファイル取得結果クラス</param>
        ''' <param name="fileList">マニュアルファイル一覧情報</param>
        ''' <param name="koshinNichiji">更新日時</param>
        ''' <param name="manualId">マニュアルID</param>
        ''' <param name="resultClass">結果初期クラス</param>
        Private Shared Sub SetResultGetManualFile(ByVal shiteiFileDownloadResult As TorneLix.DensoSeikyuAPILibrary.ResultClass.ShiteiFileDownloadResult,
                                                  ByVal fileList As IList(Of String),
                                                  ByVal koshinNichiji As String,
                                                  ByVal manualId As String,
                                                  ByVal resultClass As TorneLix.DensoSeikyuAPILibrary.ResultClass.ManualDownloadResult)

            With shiteiFileDownloadResult
                resultClass.result = .result
                resultClass.messageId = .messageId
                resultClass.message = .message
            End With

            ' Only a Success result is filled with file data; fileList(0) must exist here,
            ' otherwise the indexing throws and GetManualFile's catch reports Error.
            If resultClass.result = [Enum].Result.Success Then
                Dim manualInfo As New TorneLix.DensoSeikyuAPILibrary.ResultClass.ManualFileInfo
                Dim fileListName As String = Path.GetFileName(fileList(0))
                'マニュアルファイル拡張子
                Dim fileExtenName As String = Path.GetExtension(fileListName)

                Dim fileListNoKakuchoshi As String = Path.GetFileNameWithoutExtension(fileListName)

                '切り出し対象文字列の位置設定
                Dim withoutManualIdLen As Integer = manualId.Length + 1
                Dim withoutKoshinNichijiLen As Integer = If(String.IsNullOrEmpty(koshinNichiji), 0, koshinNichiji.Length + 1)
                ' Strips the ID plus one separator from the front, and the underscore plus stamp
                ' from the back. Example: ID M01 with stored name M01_guide_<14-digit stamp>.pdf
                ' has 24 characters without the extension. 24 minus 4 minus 15 leaves 5, giving
                ' guide.pdf. With no stamp, only the prefix is removed.
                Dim manualSize As Integer = fileListNoKakuchoshi.Length - withoutManualIdLen - withoutKoshinNichijiLen

                ' ファイル名
                manualInfo.fileName = fileListNoKakuchoshi.Substring(withoutManualIdLen, manualSize) + fileExtenName
                ' ファイル
                manualInfo.file = New MemoryStream(FileUtil.ReadBinaryFile(fileList(0), "情報"))
                ' 更新日時
                If Not String.IsNullOrEmpty(koshinNichiji) Then
                    ' updateDate is set only when a stamp was found; otherwise it keeps its
                    ' default value.
                    manualInfo.updateDate = DateTime.ParseExact(koshinNichiji, "yyyyMMddHHmmss", Nothing)
                End If

                resultClass.manualInfo = manualInfo
            End If

        End Sub

    End Class
End Namespace
