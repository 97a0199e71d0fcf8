Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Data
Imports System.XML
Imports System.Xml.Schema

''' <summary>
''' XML関連の機能を定義するクラス
''' </summary>
Friend Class XmlUtil

#Region "変数定義"

    ''' <summary>
    ''' XmlReaderの設定
    ''' </summary>
    Private Shared pXmlReaderSettings As New XmlReaderSettings

    ''' <summary>
    ''' XmlWriterの設定
    ''' </summary>
    Private Shared pXmlWriterSettings As New XmlWriterSettings

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' The constructor is Private and every member is Shared, so the class is only used through its
    ''' Shared functions and cannot be instantiated from outside.
    ''' </summary>
    Private Sub New()
    End Sub

#End Region

#Region "XmlWriterSettings取得"
    ''' <summary>
    ''' Xml書き込み設定取得
    ''' </summary>
    ''' <returns>XML書き込み設定</returns>
    Friend Shared Function GetXmlWriterSettings() As XmlWriterSettings
        ' Each call rewrites these properties on the one shared XmlWriterSettings instance and
        ' returns that same object, so every writer in this class uses identical output settings.
        With pXmlWriterSettings
            .CheckCharacters = True
            ' CloseOutput makes disposing the XmlWriter also close the stream it writes to, which
            ' WriteXmlEnc relies on to close its CryptoStream once the XML is complete.
            .CloseOutput = True
            .ConformanceLevel = ConformanceLevel.Document
            .Indent = True
            .OmitXmlDeclaration = False
            ' Entitize writes newline characters inside values as character references, so line
            ' breaks in DataTable values come back unchanged when the file is read again.
            .NewLineHandling = NewLineHandling.Entitize
            ' UTF8Encoding(False) suppresses the byte order mark, so the file starts directly with
            ' the XML declaration that OmitXmlDeclaration = False keeps.
            .Encoding = New UTF8Encoding(False)
        End With

        GetXmlWriterSettings = pXmlWriterSettings
    End Function

#End Region

#Region "XmlReaderSettings取得"

    ''' <summary>
    ''' Xml読込設定(スキーマ検証なし)
    ''' </summary>
    ''' <returns>XML読込設定</returns>
    Friend Shared Function GetXmlReaderSettings() As XmlReaderSettings
        ' Like the writer settings, this mutates and returns the single shared XmlReaderSettings
        ' field; the schema-bearing overloads call it first and then attach their Schemas to that
        ' same object.
        With pXmlReaderSettings
            .CheckCharacters = True
            .CloseInput = True
            .ConformanceLevel = ConformanceLevel.Document
            .IgnoreComments = True
            .IgnoreProcessingInstructions = True
            .IgnoreWhitespace = True
            ' Validation checks against whatever is in Schemas; the DataTable and DataSet
            ' overloads fill that from the target's own schema, so content that does not fit
            ' raises XmlSchemaValidationException, which the readers catch as XmlSchemaException.
            .ValidationType = ValidationType.Schema
        End With

        GetXmlReaderSettings = pXmlReaderSettings
    End Function

    ''' <summary>
    ''' Xml読込設定
    ''' </summary>
    ''' <param name="dataTable">対象データテーブル</param>
    ''' <returns>XML読込設定</returns>
    Friend Shared Function GetXmlReaderSettings(ByVal dataTable As DataTable) As XmlReaderSettings

        ' Builds a schema set from the XSD that the owning DataSet generates; dataTable must
        ' belong to a DataSet, otherwise the DataSet access fails before any file is opened.
        Dim xs As New XmlSchemaSet()
        Dim xsd As XmlSchema = Nothing
        Using sr As New System.IO.StringReader(dataTable.DataSet.GetXmlSchema())
            ' Passing ShowCompileError makes any problem reported while reading the schema be
            ' rethrown instead of ignored.
            xsd = XmlSchema.Read(sr, AddressOf ShowCompileError)
        End Using
        xs.Add(xsd)

        ' Reapplies the base reader flags to the shared settings before replacing Schemas, so the
        ' returned object carries both; this schema stays on the shared field until the next call
        ' replaces it.
        pXmlReaderSettings = GetXmlReaderSettings()
        pXmlReaderSettings.Schemas = xs

        GetXmlReaderSettings = pXmlReaderSettings
    End Function

#End Region

#Region "DataTable.ReadXml ファイル"

    ''' <summary>
    ''' DataTableにXMLデータを読込む
    ''' </summary>
    ''' <param name="astrFilePath">読込XMLファイルパス</param>
    ''' <param name="aDataTable">読み込んだデータを格納するデータテーブル</param>
    ''' <returns>読み込んだデータを格納したデータテーブル</returns>
    ''' <exception cref="DataAccessException">XML取得処理で例外が発生した場合</exception>
    Friend Shared Function ReadXml(ByVal astrFilePath As String, ByVal aDataTable As DataTable) As DataTable

        ' Opening, parsing and validation all run inside one Try, so each of their failures goes
        ' through the same mapping below.
        Try
            Using XmlReader As XmlReader = XmlReader.Create(astrFilePath, GetXmlReaderSettings(aDataTable))
                aDataTable.ReadXml(XmlReader)
            End Using

        Catch ex As Exception

            ' Each branch throws, so the final Throw is reached only by unmatched types; access
            ' denial becomes S1DSM1002E with the display path from FileUtil.GetDSDataPath, bad XML
            ' or schema violations S1DSM1009E, and a missing file S1DSM1010E with file name and
            ' full path.
            If TypeOf ex Is UnauthorizedAccessException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E, aDataTable.TableName, FileUtil.GetDSDataPath(astrFilePath)), ex)

            ElseIf TypeOf ex Is XmlException OrElse TypeOf ex Is XmlSchemaException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1009E, "文字列はXMLとして"), ex, True)

            ElseIf TypeOf ex Is FileNotFoundException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1010E, Path.GetFileName(astrFilePath), astrFilePath), ex)

            End If
            ' Anything else, such as DirectoryNotFoundException for a missing folder or a failure
            ' inside GetXmlReaderSettings, is reported as S1DSM1005E with the table name.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E, aDataTable.TableName), ex, True)
        End Try

        ' Returns the same DataTable that was passed in, now filled; no new table is created.
        Return aDataTable
    End Function

    ''' <summary>
    ''' DatasetにXML(Schema)データを読込む
    ''' </summary>
    ''' <param name="astrFilePath">読込XMLファイルパス</param>
    ''' <param name="aDataSet">読み込んだデータを格納するデータテーブル</param>
    ''' <returns>読み込んだデータを格納したデータテーブル</returns>
    ''' <exception cref="DataAccessException">XML取得処理で例外が発生した場合</exception>
    Friend Shared Function ReadXmlDataSet(ByVal astrFilePath As String, ByVal aDataSet As DataSet) As DataSet

        ' Same flow as the DataTable reader, but the schema covers the whole DataSet, so one file
        ' can fill several related tables, and messages name the DataSet instead of a table.
        Try
            Using XmlReader As XmlReader = XmlReader.Create(astrFilePath, GetXmlReaderSettingsDataSet(aDataSet))
                aDataSet.ReadXml(XmlReader)
            End Using

        Catch ex As Exception

            If TypeOf ex Is UnauthorizedAccessException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E, aDataSet.DataSetName, FileUtil.GetDSDataPath(astrFilePath)), ex)

            ElseIf TypeOf ex Is XmlException OrElse TypeOf ex Is XmlSchemaException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1009E, "文字列はXMLとして"), ex, True)

            ElseIf TypeOf ex Is FileNotFoundException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1010E, Path.GetFileName(astrFilePath), astrFilePath), ex)

            End If
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E, aDataSet.DataSetName), ex, True)
        End Try

        Return aDataSet
    End Function

#End Region

#Region "DataTable.ReadXmlEnc"

    ''' <summary>
    ''' DataTableに暗号化されているXMLデータを読込む
    ''' </summary>
    ''' <param name="astrFilePath">読込XMLファイルパス</param>
    ''' <param name="aDataTable">読み込んだデータを格納するデータテーブル</param>
    ''' <returns>読み込んだデータを格納したデータテーブル</returns>
    ''' <exception cref="DataAccessException">XML取得処理で例外が発生した場合</exception>
    Friend Shared Function ReadXmlEnc(ByVal astrFilePath As String, ByVal aDataTable As DataTable) As DataTable

        Try

            ' Key and IV are both cut from the same fixed byte sequence by ResizeBytesArray,
            ' exactly as WriteXmlEnc does; changing the source string or ResizeBytesArray makes
            ' existing encrypted files unreadable.
            Dim rm As New RijndaelManaged
            Dim key() As Byte = Encoding.UTF8.GetBytes("SKAUUIMRKTS")
            ' The target lengths come from a new RijndaelManaged's defaults, a 256-bit key and
            ' 128-bit block, so the bytes are resized to 32 for the key and 16 for the IV.
            rm.Key = ResizeBytesArray(key, rm.Key.Length)
            rm.IV = ResizeBytesArray(key, rm.IV.Length)
            ' FileMode.Open throws FileNotFoundException for a missing file, which maps to
            ' S1DSM1010E below.
            Using fs As New FileStream(astrFilePath, FileMode.Open, FileAccess.Read)
                Dim decryptor As ICryptoTransform = rm.CreateDecryptor()

                ' The XmlReader pulls plaintext from the CryptoStream, which decrypts file bytes
                ' as they are read, so no decrypted copy is written to disk.
                Using decStrm As New CryptoStream(fs, decryptor, CryptoStreamMode.Read)

                    ' A file written with different key bytes typically fails here, either as a
                    ' CryptographicException from padding, reported as S1DSM1005E, or as an
                    ' XmlException from garbled text, reported as S1DSM1009E.
                    Using xReader As XmlReader = XmlReader.Create(decStrm, GetXmlReaderSettings(aDataTable))
                        aDataTable.ReadXml(xReader)
                    End Using
                End Using
            End Using


        Catch ex As Exception

            If TypeOf ex Is UnauthorizedAccessException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E, aDataTable.TableName, FileUtil.GetDSDataPath(astrFilePath)), ex)

            ElseIf TypeOf ex Is XmlException OrElse TypeOf ex Is XmlSchemaException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1009E, "文字列はXMLとして"), ex, True)

            ElseIf TypeOf ex Is FileNotFoundException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1010E, Path.GetFileName(astrFilePath), astrFilePath), ex)

            End If
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E, aDataTable.TableName), ex)
        End Try

        Return aDataTable
    End Function

    ''' <summary>
    ''' Datasetに暗号化されているXMLデータを読込む
    ''' </summary>
    ''' <param name="astrFilePath">読込XMLファイルパス</param>
    ''' <param name="aDataSet">読み込んだデータを格納するデータテーブル</param>
    ''' <returns>読み込んだデータを格納したデータテーブル</returns>
    ''' <exception cref="DataAccessException">XML取得処理で例外が発生した場合</exception>
    Friend Shared Function ReadXmlEncDataSet(ByVal astrFilePath As String, ByVal aDataSet As DataSet) As DataSet

        ' Decrypting counterpart of ReadXmlDataSet; the key and IV derivation must stay identical
        ' to ReadXmlEnc and WriteXmlEnc.
        Try

            Dim rm As New RijndaelManaged
            Dim key() As Byte = Encoding.UTF8.GetBytes("SKAUUIMRKTS")
            rm.Key = ResizeBytesArray(key, rm.Key.Length)
            rm.IV = ResizeBytesArray(key, rm.IV.Length)
            Using fs As New FileStream(astrFilePath, FileMode.Open, FileAccess.Read)
                Dim decryptor As ICryptoTransform = rm.CreateDecryptor()

                Using decStrm As New CryptoStream(fs, decryptor, CryptoStreamMode.Read)

                    ' GetXmlReaderSettingsDataSet is used so validation covers every table in the
                    ' DataSet.
                    Using xReader As XmlReader = XmlReader.Create(decStrm, GetXmlReaderSettingsDataSet(aDataSet))
                        aDataSet.ReadXml(xReader)
                    End Using
                End Using
            End Using


        Catch ex As Exception

            If TypeOf ex Is UnauthorizedAccessException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E, aDataSet.DataSetName, FileUtil.GetDSDataPath(astrFilePath)), ex)

            ElseIf TypeOf ex Is XmlException OrElse TypeOf ex Is XmlSchemaException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1009E, "文字列はXMLとして"), ex, True)

            ElseIf TypeOf ex Is FileNotFoundException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1010E, Path.GetFileName(astrFilePath), astrFilePath), ex)

            End If
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E, aDataSet.DataSetName), ex)
        End Try

        Return aDataSet
    End Function

    ''' <summary>
    ''' Dataset読込用 XmlReaderSettings 取得
    ''' </summary>
    ''' <param name="dataSet">対象データテーブル</param>
    ''' <returns>XmlReaderSettings </returns>
    Friend Shared Function GetXmlReaderSettingsDataSet(ByVal dataSet As DataSet) As XmlReaderSettings

        ' Same as the DataTable overload, except the XSD comes directly from the DataSet, so no
        ' owning-set lookup is needed; it also replaces Schemas on the shared settings object.
        Dim xs As New XmlSchemaSet()
        Dim xsd As XmlSchema = Nothing
        Using sr As New System.IO.StringReader(dataSet.GetXmlSchema())
            xsd = XmlSchema.Read(sr, AddressOf ShowCompileError)
        End Using
        xs.Add(xsd)

        pXmlReaderSettings = GetXmlReaderSettings()
        pXmlReaderSettings.Schemas = xs

        GetXmlReaderSettingsDataSet = pXmlReaderSettings
    End Function

#End Region

#Region "DataTable.WriteXml"

    ''' <summary>
    ''' XMLファイルにデータテーブルの保持データを書き込む
    ''' </summary>
    ''' <param name="astrFilePath">出力XMLファイルパス</param>
    ''' <param name="aDataTable">出力対象データテーブル</param>
    ''' <exception cref="DataAccessException">XML出力処理で例外が発生した場合</exception>
    Friend Shared Sub WriteXml(ByVal astrFilePath As String, _
                               ByVal aDataTable As DataTable)

        'ディスク空き容量不足チェック
        FileUtil.CheckFreeSpace()

        ' FileUtil.CheckFreeSpace runs before this Try, so whatever it throws reaches the caller
        ' unwrapped rather than as DataAccessException.
        Try
            '出力先フォルダ存在チェック/作成
            Dim lstrFolderPath As String = System.IO.Path.GetDirectoryName(astrFilePath)
            ' An existing target is reset to Normal because creating a file over a read-only or
            ' hidden one is refused with UnauthorizedAccessException; a missing folder is created
            ' so XmlWriter.Create can make the file.
            If FileUtil.FolderExists(lstrFolderPath, "情報") Then
                '既に存在する場合、出力対象XMLファイルが存在する場合、読み取り専用ファイルまたは隠しファイルの場合は通常ファイルに変更する
                Dim lFileInfo As New FileInfo(astrFilePath)
                If lFileInfo.Exists Then
                    If (lFileInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        ' Assigning Normal clears every attribute at once, so a file both
                        ' read-only and hidden is fully reset by this first branch; the ElseIf
                        ' only handles hidden files that are writable.
                        lFileInfo.Attributes = FileAttributes.Normal
                    ElseIf (lFileInfo.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
                        lFileInfo.Attributes = FileAttributes.Normal
                    End If
                End If
            Else
                FileUtil.CreateFolder(lstrFolderPath, "情報")
            End If

            ' Creating the writer from a path overwrites any existing file, and with CloseOutput
            ' set the file is closed when the Using ends.
            Using xmlWrite As XmlWriter = XmlWriter.Create(astrFilePath, GetXmlWriterSettings)
                aDataTable.WriteXml(xmlWrite)
            End Using

        Catch ex As UnauthorizedAccessException
            ' Only access denial gets its own message, S1DSM1003E with table name and display
            ' path; every other failure, including folder creation errors, becomes S1DSM1006E.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1003E, aDataTable.TableName, FileUtil.GetDSDataPath(astrFilePath)), ex)

        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1006E, aDataTable.TableName), ex, True)
        End Try
    End Sub

#End Region

#Region "DataTable.WriteXmlEnc"

    ''' <summary>
    ''' XMLファイルにデータテーブルの保持データを書き込む(暗号化)
    ''' </summary>
    ''' <param name="astrFilePath">出力XMLファイルパス</param>
    ''' <param name="aDataTable">出力対象データテーブル</param>
    ''' <exception cref="DataAccessException">XML出力処理で例外が発生した場合</exception>
    Friend Shared Sub WriteXmlEnc(ByVal astrFilePath As String, _
                                  ByVal aDataTable As DataTable)

        'ディスク空き容量不足チェック
        FileUtil.CheckFreeSpace()

        ' Same folder and attribute preparation as WriteXml, after which the XML is encrypted on
        ' its way to disk.
        Try
            '出力先フォルダ存在チェック/作成
            Dim lstrFolderPath As String = System.IO.Path.GetDirectoryName(astrFilePath)
            If FileUtil.FolderExists(lstrFolderPath, "情報") Then
                '既に存在する場合、出力対象XMLファイルが存在する場合、読み取り専用ファイルまたは隠しファイルの場合は通常ファイルに変更する
                Dim lFileInfo As New FileInfo(astrFilePath)
                If lFileInfo.Exists Then
                    If (lFileInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        lFileInfo.Attributes = FileAttributes.Normal
                    ElseIf (lFileInfo.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
                        lFileInfo.Attributes = FileAttributes.Normal
                    End If
                End If
            Else
                FileUtil.CreateFolder(lstrFolderPath, "情報")
            End If

            Dim rm As New RijndaelManaged
            Dim key() As Byte = Encoding.UTF8.GetBytes("SKAUUIMRKTS")
            rm.Key = ResizeBytesArray(key, rm.Key.Length)
            rm.IV = ResizeBytesArray(key, rm.IV.Length)
            ' FileMode.Create truncates an existing file, which is why attributes are reset first.
            Using fs As New FileStream(astrFilePath, FileMode.Create, FileAccess.Write)
                Dim encryptor As ICryptoTransform = rm.CreateEncryptor()

                ' The Using blocks close inner to outer: the XmlWriter flushes its last XML into
                ' the CryptoStream, which then writes the final padded block before the FileStream
                ' closes; without that final block the file cannot be decrypted.
                Using encStrm As New CryptoStream(fs, encryptor, CryptoStreamMode.Write)

                    Using xmlWrite As XmlWriter = XmlWriter.Create(encStrm, GetXmlWriterSettings)
                        aDataTable.WriteXml(xmlWrite)
                    End Using
                End Using
            End Using

        Catch ex As UnauthorizedAccessException
            ' Same mapping as WriteXml: access denial as S1DSM1003E, anything else, encryption
            ' errors included, as S1DSM1006E.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1003E, aDataTable.TableName, FileUtil.GetDSDataPath(astrFilePath)), ex)

        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1006E, aDataTable.TableName), ex)
        End Try
    End Sub

#End Region

#Region "XmlDocument.WriteXml"

    ''' <summary>
    ''' XMLファイルにデータテーブルの保持データを書き込む
    ''' </summary>
    ''' <param name="astrFilePath">出力XMLファイルパス</param>
    ''' <param name="astrValue">XML形式文字列</param>
    Friend Shared Function WriteXml(ByVal astrFilePath As String, ByVal astrValue As String) As Boolean

        '結果
        Dim blnResult As Boolean = False

        'ディスク空き容量不足チェック
        FileUtil.CheckFreeSpace()

        ' Writes an XML string instead of a DataTable after the same folder and attribute
        ' preparation; the result is True whenever the method returns, since every failure is
        ' thrown as DataAccessException.
        Try
            '出力先フォルダ存在チェック/作成
            Dim lstrFolderPath As String = System.IO.Path.GetDirectoryName(astrFilePath)
            If FileUtil.FolderExists(lstrFolderPath, "情報") Then
                '既に存在する場合、出力対象XMLファイルが存在する場合、読み取り専用ファイルまたは隠しファイルの場合は通常ファイルに変更する
                Dim lFileInfo As New FileInfo(astrFilePath)
                If lFileInfo.Exists Then
                    If (lFileInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        lFileInfo.Attributes = FileAttributes.Normal
                    ElseIf (lFileInfo.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
                        lFileInfo.Attributes = FileAttributes.Normal
                    End If
                End If
            Else
                FileUtil.CreateFolder(lstrFolderPath, "情報")
            End If

            'XmlDocument読込(XML文字列をロード)
            Dim xmlDoc As New XmlDocument
            ' The string is parsed before XmlWriter.Create opens the target, so malformed input
            ' such as "<a><b></a>" throws XmlException here and leaves an existing file untouched.
            xmlDoc.LoadXml(astrValue)

            'XML書込
            Using xmlWrite As XmlWriter = XmlWriter.Create(astrFilePath, GetXmlWriterSettings)
                ' LoadXml drops insignificant whitespace by default, so the saved layout comes
                ' from the Indent setting of the shared writer settings, not from the input's
                ' formatting.
                xmlDoc.Save(xmlWrite)
            End Using
            '正常であれば結果をTrueに更新する
            blnResult = True

        Catch ex As UnauthorizedAccessException
            ' With no DataTable here, messages use the fixed word ファイル where the other writers put
            ' a table name.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1003E, "ファイル", FileUtil.GetDSDataPath(astrFilePath)), ex)

        Catch ex As XmlException
            ' Only XmlException, from LoadXml, gets S1DSM1009E; other failures fall to S1DSM1006E.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1009E, "文字列はXMLとして"), ex, True)

        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1006E, "ファイル"), ex, True)
        End Try

        Return blnResult
    End Function

#End Region

#Region "Schema検証"
    ''' <summary>
    ''' XmlSchemaSet検証エラー出力処理
    ''' </summary>
    ''' <param name="sender">呼び出し元</param>
    ''' <param name="e">スキーマ違反エラー</param>
    Private Shared Sub ShowCompileError(ByVal sender As Object, _
                           ByVal e As ValidationEventArgs)

        ' Rethrowing from the callback stops XmlSchema.Read at the first reported error instead of
        ' returning a schema that had errors.
        Throw e.Exception
    End Sub

#End Region

#Region "エスケープ変換処理"

    ''' <summary>
    ''' 文字列のエンティティ参照処理
    ''' </summary>
    ''' <param name="value">変換対象文字列</param>
    ''' <returns>変換済み文字列</returns>
    Friend Shared Function ConvertEscapeString(ByVal value As String) As String

        ' A Nothing input throws NullReferenceException on Replace, and the Catch returns it
        ' unchanged as Nothing.
        Try
            ' "&" is replaced first so the ampersands added by later entities are not escaped
            ' again: "a<b&c" becomes "a&lt;b&amp;c", whereas doing "<" first would give
            ' "a&amp;lt;b&amp;c"; apostrophes are left as they are.
            Return value.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
        Catch ex As Exception
            '変換できない場合には、変換対象値の文字列を返す
            Return value
        End Try
    End Function

#End Region

#Region "XmlReader.ReadXml ファイル"

    ''' <summary>
    ''' Dictionaryに設定XMLデータを読込む
    ''' </summary>
    ''' <param name="astrFilePath">読込XMLファイルパス</param>
    ''' <returns>読み込んだデータを格納したデータテーブル</returns>
    ''' <exception cref="DataAccessException">XML取得処理で例外が発生した場合</exception>
    Friend Shared Function ReadXml(ByVal astrFilePath As String) As Dictionary(Of String, String)

        '戻り値
        Dim ldctConfigData As New Dictionary(Of String, String)

        ' Reads a flat settings file with default reader settings: each element's local name is
        ' remembered and the next text node is stored under it, so
        ' <Config><Server>host</Server><Port>80</Port></Config> yields Server=host and Port=80.
        Try
            Using lxmlReader As XmlReader = XmlReader.Create(astrFilePath)

                Dim lstrKey As String = Nothing

                ' Attributes, whitespace, CDATA and comments are other node types and fall through
                ' the Select unread; an empty element adds nothing, and its name is overwritten by
                ' the next element.
                While lxmlReader.Read
                    Select Case lxmlReader.NodeType
                        Case XmlNodeType.Element
                            lstrKey = lxmlReader.LocalName     'ElementName
                            Continue While
                        Case XmlNodeType.Text
                            ' Dictionary.Add throws ArgumentException when the same element name
                            ' carries text twice, and that leaves through the generic branch as
                            ' S1DSM1005E.
                            ldctConfigData.Add(lstrKey, lxmlReader.Value)
                            Continue While
                    End Select
                End While
            End Using

        Catch ex As Exception

            If TypeOf ex Is UnauthorizedAccessException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E, "ファイル", FileUtil.GetDSDataPath(astrFilePath)), ex)

            ElseIf TypeOf ex Is XmlException OrElse TypeOf ex Is XmlSchemaException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1009E, "文字列はXMLとして"), ex, True)

            ElseIf TypeOf ex Is FileNotFoundException Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1010E, Path.GetFileName(astrFilePath), astrFilePath), ex)

            End If
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E, "ファイル"), ex, True)
        End Try

        ' The dictionary is empty when the file contains elements but no text.
        Return ldctConfigData
    End Function

#End Region

#Region "private関数"
    ''' <summary>
    ''' バイト型配列のサイズ変更
    ''' </summary>
    ''' <param name="bytes">定義元バイト型データ</param>
    ''' <param name="newSize">新しい配列の長さ</param>
    ''' <returns>バイト型配列</returns>
    Private Shared Function ResizeBytesArray(ByVal bytes() As Byte, _
                                             ByVal newSize As Integer) As Byte()

        ' newBytes starts zero-filled at exactly newSize; a shorter or equal input is copied to
        ' the front with the rest left zero, and a longer one is folded by XOR, so 20 bytes into
        ' 16 fill positions 0–15 and then XOR bytes 16–19 into positions 0–3.
        Dim newBytes(newSize - 1) As Byte
        If bytes.Length <= newSize Then
            For i As Integer = 0 To bytes.Length - 1
                newBytes(i) = bytes(i)
            Next
        Else
            Dim n As Integer = 0
            For i As Integer = 0 To bytes.Length - 1
                newBytes(n) = newBytes(n) Xor bytes(i)
                n += 1
                ' Wrapping n back to 0 keeps the fold inside the array for inputs of any length,
                ' including several times newSize.
                If n >= newBytes.Length Then
                    n = 0
                End If
            Next
        End If
        ' The input array is never modified, so the same source bytes can be resized once for the
        ' key and again for the IV.
        Return newBytes
    End Function


#End Region

End Class
