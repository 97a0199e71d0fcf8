Option Explicit On
Option Infer On
Option Strict On

Imports Microsoft.Win32
Imports System.Drawing.Imaging
Imports System.IO

''' <summary>
''' Static helpers for file and folder work. Before writing, they check free space and clear
''' read-only or hidden flags. I/O failures are turned into DataAccessException, with a message ID
''' picked by the kind of failure: access denied versus anything else, and read versus write versus
''' delete.
''' </summary>
Friend Class FileUtil

    ''' <summary>
    ''' The private constructor keeps the class from being created; every member is Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' 空き容量チェック
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Friend Shared Sub CheckFreeSpace()
        'ドライブのルートディレクトリを取得
        Dim astrDriveName As String = Path.GetPathRoot(My.Application.Info.DirectoryPath)

        ' The drive checked is the one holding the application folder, not the drive of the path
        ' being written. For example, an application under C:\App writing to D:\out is checked
        ' against C:\.
        Dim objRoot As New DriveInfo(astrDriveName)

        '空き容量が100MB未満の場合
        If objRoot.IsReady Then
            ' The limit is 100 * 1024 * 1024 = 104,857,600 bytes. The product fits in Integer and
            ' is widened for the comparison with the Long free-space value.
            If objRoot.AvailableFreeSpace < 100 * 1024 * 1024 Then
                ' A drive with too little space and a drive that is not ready both raise
                ' S1DSM1001E with addSystemErrorMessage False, so callers cannot tell the two
                ' cases apart from the message.
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1001E), addSystemErrorMessage:=False)
            End If
        Else
            'ドライブが正しくない場合
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1001E), addSystemErrorMessage:=False)
        End If

    End Sub


    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' ファイルを作成する。
    ''' <para>
    ''' 戻り値：なし
    ''' </para>
    ''' </summary>
    ''' <param name="astrFilePath">ファイルパス</param> 
    ''' <param name="astrText">ファイルテキスト</param>
    ''' <param name="astrFileName">ファイル名</param>
    ''' ----------------------------------------------------------------------------
    Friend Shared Sub CreateFile(ByVal astrFilePath As String, ByVal astrText As String, Optional ByVal astrFileName As String = "情報")

        ' This runs before the Try, so its DataAccessException reaches the caller unchanged
        ' instead of being rewrapped as S1DSM1006E by the generic catch below.
        CheckFreeSpace()

        Try
            ' For "C:\out\a.txt" this gives "C:\out", the folder that is tested and, if it is
            ' missing, created.
            Dim folderpath As String = Path.GetDirectoryName(astrFilePath)

            'フォルダが存在するかをみる
            If FolderExists(folderpath) Then
                ' The attribute reset is only needed when the folder already existed; a newly
                ' created folder cannot hold the file yet.
                Dim fi As FileInfo = New FileInfo(astrFilePath)

                '対象のファイルが読み取り専用になっている場合、読み取り専用解除
                '隠しファイルになっている場合、隠しファイル解除
                If fi.Exists Then
                    ' Setting Normal replaces every attribute at once, so a file that is both
                    ' read-only and hidden is fully cleared by the first branch; the ElseIf covers
                    ' files that are hidden but not read-only. Without this, writing with
                    ' FileMode.Create over either kind of file raises UnauthorizedAccessException.
                    If (fi.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        fi.Attributes = FileAttributes.Normal
                    ElseIf (fi.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
                        fi.Attributes = FileAttributes.Normal
                    End If
                End If
            Else
                'フォルダを作る
                CreateFolder(folderpath)
            End If

            ' Writes the text as Shift_JIS bytes and replaces any earlier content of the file.
            File.WriteAllText(astrFilePath,
                              astrText,
                              System.Text.Encoding.GetEncoding("Shift_JIS"))
        Catch ex As UnauthorizedAccessException
            ' Access denied is reported as S1DSM1003E with the display name and the parent folder
            ' from GetDSDataPath, not the full file path.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1003E,
                                                               astrFileName,
                                                               GetDSDataPath(astrFilePath)), ex)
        Catch ex As Exception
            ' Every other failure becomes S1DSM1006E with the original as the inner exception.
            ' This includes a DataAccessException thrown by CreateFolder or FolderExists above:
            ' this catch wraps it again, so an access error while creating the folder surfaces
            ' here as S1DSM1006E, not S1DSM1003E.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1006E,
                                                               astrFileName),
                                          ex, True)
        End Try

    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' ファイルを作成する。
    ''' <para>
    ''' 戻り値：なし
    ''' </para>
    ''' </summary>
    ''' <param name="astrFilePath">ファイルパス</param> 
    ''' <param name="aByte">出力内容</param>
    ''' <param name="astrFileName">ファイル名</param>
    ''' ----------------------------------------------------------------------------
    Friend Shared Sub CreateFile(ByVal astrFilePath As String, ByVal aByte As Byte(), Optional ByVal astrFileName As String = "情報")

        ' Same order as the text overload: the space check outside the Try, then folder
        ' preparation, then the write.
        CheckFreeSpace()

        Try
            Dim folderpath As String = Path.GetDirectoryName(astrFilePath)

            'フォルダが存在するかをみる
            If FolderExists(folderpath) Then
                ' The attribute handling matches the text overload; WriteAllBytes also opens the
                ' target with FileMode.Create and fails on a read-only or hidden file.
                Dim fi As FileInfo = New FileInfo(astrFilePath)

                '対象のファイルが読み取り専用になっている場合、読み取り専用解除
                '隠しファイルになっている場合、隠しファイル解除
                If fi.Exists Then
                    If (fi.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        fi.Attributes = FileAttributes.Normal
                    ElseIf (fi.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
                        fi.Attributes = FileAttributes.Normal
                    End If
                End If
            Else
                'フォルダを作る
                CreateFolder(folderpath)
            End If

            'ファイル作成
            File.WriteAllBytes(astrFilePath, aByte)
        Catch ex As UnauthorizedAccessException
            ' Access-denied and generic failures map to the same message IDs as the text overload.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1003E,
                                                               astrFileName,
                                                               GetDSDataPath(astrFilePath)), ex)
        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1006E,
                                                               astrFileName),
                                          ex, True)
        End Try

    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' ファイルを作成する。(Encoding)
    ''' </summary>
    ''' <param name="astrFilePath">ファイルパス</param> 
    ''' <param name="aByte">出力内容</param>
    ''' <param name="astrFileName">ファイル名</param>
    '''-----------------------------------------------------------------------------
    Friend Shared Sub CreateFileEnc(ByVal astrFilePath As String, ByVal aByte As Byte(), Optional ByVal astrFileName As String = "情報")
        ' Prepares the folder and target file exactly as CreateFile does, then writes aByte
        ' encrypted with Rijndael. The bytes can be restored only by ReadBinaryFileEnc, which
        ' derives the same key and IV.
        CheckFreeSpace()

        Try
            ' An existing target keeps its name but loses its read-only or hidden flags before it
            ' is truncated below.
            Dim folderpath As String = Path.GetDirectoryName(astrFilePath)

            'フォルダが存在するかをみる
            If FolderExists(folderpath) Then
                Dim fi As FileInfo = New FileInfo(astrFilePath)

                '対象のファイルが読み取り専用になっている場合、読み取り専用解除
                '隠しファイルになっている場合、隠しファイル解除
                If fi.Exists Then
                    If (fi.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        fi.Attributes = FileAttributes.Normal
                    ElseIf (fi.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
                        fi.Attributes = FileAttributes.Normal
                    End If
                End If
            Else
                'フォルダを作る
                CreateFolder(folderpath)
            End If
            'Rijndaelインスタンスを作成
            Dim rijndael As New System.Security.Cryptography.RijndaelManaged()

            'キーと初期化ベクトルを設定
            'ほかの人には絶対に分からないように適当に決めた キーとIVを使用
            Dim key_iv_srt As Byte() = System.Text.Encoding.UTF8.GetBytes("SKAUUIMRKTS")

            ' Reading rijndael.Key and rijndael.IV first only supplies their default sizes, 32 and
            ' 16 bytes; the random values generated for them are overwritten at once. Key and IV
            ' are both cut from the same byte string by ResizeBytesArray, so any change here must
            ' be matched in ReadBinaryFileEnc, or files already written can no longer be read.
            rijndael.Key = FileUtil.ResizeBytesArray(key_iv_srt, rijndael.Key.Length)
            rijndael.IV = FileUtil.ResizeBytesArray(key_iv_srt, rijndael.IV.Length)

            ' FileMode.Create truncates an existing file as soon as it is opened, so its old
            ' content is gone even if encryption then fails.
            Using fileStreamWrite As New FileStream(astrFilePath, FileMode.Create, FileAccess.Write)
                '作成
                Dim encryptor = rijndael.CreateEncryptor()

                '関連付ける
                Using cryptoStreamWrite As New System.Security.Cryptography.CryptoStream(fileStreamWrite, encryptor, System.Security.Cryptography.CryptoStreamMode.Write)
                    ' Ending the CryptoStream's Using block, before the FileStream's, writes the
                    ' final padded block. With the default CBC mode and PKCS7 padding, 20 input
                    ' bytes become 32 bytes on disk, and exactly 16 input bytes also become 32,
                    ' because a full padding block is added.
                    cryptoStreamWrite.Write(aByte, 0, aByte.Length)
                End Using
            End Using
        Catch ex As UnauthorizedAccessException
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1003E,
                           astrFileName,
                           GetDSDataPath(astrFilePath)), ex)
        Catch ex As Exception
            ' Unlike the CreateFile overloads, no third argument is passed with S1DSM1006E here.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1006E,
                                                              astrFileName),
                                          ex)
        End Try
    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' ファイルを読込む。
    ''' <para>
    ''' 戻り値：ファイルが存在しない場合は空文字
    ''' </para>
    ''' </summary>
    ''' <param name="astrFilePath">ファイルパス</param> 
    ''' <param name="astrFileName">ファイル名</param>
    ''' ----------------------------------------------------------------------------
    Friend Shared Function ReadFile(ByVal astrFilePath As String, Optional ByVal astrFileName As String = "情報") As String
        ' IsReadFile is set only after ReadAllText returns, and nothing after that can throw.
        ' Inside the access-denied catch it is therefore still False, and the error is always
        ' rethrown.
        Dim IsReadFile As Boolean = False
        Dim strReadFileTex As String = String.Empty

        ' No encoding is given, so ReadAllText looks for a byte-order mark and otherwise decodes
        ' the bytes as UTF-8.
        Try
            'テキスト読込
            strReadFileTex = File.ReadAllText(astrFilePath)
            '読込終了
            IsReadFile = True
        Catch ex As UnauthorizedAccessException
            If Not IsReadFile Then
                ' Access denied on reading uses S1DSM1002E, the read counterpart of the S1DSM1003E
                ' used by the writers.
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E,
                                                               astrFileName,
                                                               GetDSDataPath(astrFilePath)), ex)
            End If
        Catch ex As FileNotFoundException
            ' A missing file gives S1DSM1010E with its bare name and full path. A missing folder
            ' raises DirectoryNotFoundException instead, which falls through to S1DSM1005E.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1010E,
                                                               Path.GetFileName(astrFilePath),
                                                               astrFilePath), ex)
        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E,
                                                               astrFileName),
                                          ex, True)
        End Try

        ' Reached only after a successful read, because every catch branch throws. An empty String
        ' is returned only when the file itself is empty.
        Return strReadFileTex

    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' ファイルを読込む。
    ''' <para>
    ''' 戻り値：ファイルバイナリデータ
    ''' </para>
    ''' </summary>
    ''' <param name="astrFilePath">ファイルパス</param> 
    ''' <param name="astrFileName">ファイル名</param>
    ''' ----------------------------------------------------------------------------
    Friend Shared Function ReadBinaryFile(ByVal astrFilePath As String, Optional ByVal astrFileName As String = "情報") As Byte()
        Dim IsReadFile As Boolean = False
        Dim byteReadFileData(10240) As Byte

        Try
            'テキスト読込
            Using fileStreamRead As FileStream =
                    New FileStream(astrFilePath, FileMode.Open, FileAccess.Read)
                ' Dim arr(n - 1) declares n elements, so the buffer matches the file size exactly;
                ' a 0-byte file gives arr(-1), an empty array. A file longer than the Integer
                ' range makes CType throw OverflowException, which is reported as S1DSM1005E.
                Dim lngFileLength As Long = fileStreamRead.Length
                Dim byteFileRead(CType(lngFileLength - 1, Integer)) As Byte

                fileStreamRead.Read(byteFileRead, 0, byteFileRead.Length)

                ' Returning from inside the Using block still disposes the stream before the array
                ' reaches the caller.
                Return byteFileRead
            End Using
        Catch ex As UnauthorizedAccessException
            If Not IsReadFile Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E,
                                                               astrFileName,
                                                               GetDSDataPath(astrFilePath)), ex)
            End If
        Catch ex As FileNotFoundException
            ' The message IDs match ReadFile: S1DSM1002E for access denied, S1DSM1010E for a
            ' missing file, S1DSM1005E for everything else.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1010E,
                                                               Path.GetFileName(astrFilePath),
                                                               astrFilePath), ex)
        Catch ex As Exception
            ' No third argument is passed here, unlike ReadFile's generic catch.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E,
                                                               astrFileName), ex)
        End Try

        Return byteReadFileData

    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' ファイルを読込む。(Encoding)
    ''' </summary>
    ''' <param name="astrFilePath">ファイルパス</param> 
    ''' <param name="astrFileName">ファイル名</param>
    '''-----------------------------------------------------------------------------
    Friend Shared Function ReadBinaryFileEnc(ByVal astrFilePath As String, Optional ByVal astrFileName As String = "情報") As Byte()
        ' Reverses CreateFileEnc: it rebuilds the same key and IV, decrypts the whole file into
        ' memory and returns the plain bytes.
        Dim IsReadFile As Boolean = False
        Dim byteReadFileData(10240) As Byte

        Try
            'Rijndaelインスタンスを作成
            Dim rijndael As New System.Security.Cryptography.RijndaelManaged()

            'キーと初期化ベクトルを設定
            'ほかの人には絶対に分からないように適当に決めた キーとIVを使用
            Dim key_iv_srt As Byte() = System.Text.Encoding.UTF8.GetBytes("SKAUUIMRKTS")

            ' The key and IV must be derived exactly as in CreateFileEnc. Any difference makes
            ' decryption fail with a CryptographicException, which the generic catch reports as
            ' S1DSM1005E.
            rijndael.Key = FileUtil.ResizeBytesArray(key_iv_srt, rijndael.Key.Length)
            rijndael.IV = FileUtil.ResizeBytesArray(key_iv_srt, rijndael.IV.Length)

            'テキスト読込
            Using fileStreamRead As FileStream =
                New FileStream(astrFilePath, FileMode.Open, FileAccess.Read)
                Dim lngFileLength As Long = fileStreamRead.Length
                ' The buffer is sized to the encrypted length. PKCS7 padding makes that at least
                ' one byte more than the plain data, so the decrypted bytes always fit.
                Dim byteFileRead(CType(lngFileLength - 1, Integer)) As Byte
                Dim decryptor = rijndael.CreateDecryptor()
                Using cryptoStreamRead As New System.Security.Cryptography.CryptoStream(fileStreamRead, decryptor, System.Security.Cryptography.CryptoStreamMode.Read)
                    ' Read returns the number of plain bytes, and ReDim Preserve trims the buffer
                    ' to that count. For example, a 32-byte file holding 20 plain bytes gives
                    ' intReadLength 20 and an array indexed 0 to 19.
                    Dim intReadLength As Integer = cryptoStreamRead.Read(byteFileRead, 0, byteFileRead.Length)
                    ReDim Preserve byteFileRead(intReadLength - 1)

                    Return byteFileRead
                End Using
            End Using
        Catch ex As UnauthorizedAccessException
            If Not IsReadFile Then
                ' Access denied on the encrypted file reports its parent folder, as in the other
                ' readers.
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E,
                           astrFileName,
                           GetDSDataPath(astrFilePath)), ex)
            End If
        Catch ex As FileNotFoundException
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1010E,
                           Path.GetFileName(astrFilePath),
                           astrFilePath), ex)
        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E,
               astrFileName), ex)
        End Try

        Return byteReadFileData
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' ファイルのコピー
    ''' <para>
    ''' 戻り値：なし
    ''' </para>
    ''' </summary>
    ''' <param name="astrSrcFilePath">コピー元ファイルパス</param> 
    ''' <param name="astrDistFilePath">コピー先ファイルパス</param>
    ''' <param name="astrFileName">ファイル名</param>
    ''' ----------------------------------------------------------------------------
    Friend Shared Sub CopyFile(ByVal astrSrcFilePath As String, ByVal astrDistFilePath As String, Optional ByVal astrFileName As String = "情報")

        ' The free-space check is outside the Try, as in CreateFile, so its error is not
        ' rewrapped.
        CheckFreeSpace()

        Dim IsDistWrite As Boolean = False

        '--------------------------------------------------------------------------
        ' ファイルコピー
        '--------------------------------------------------------------------------
        Try
            Dim pathDstFile As String = Path.GetDirectoryName(astrDistFilePath)

            'フォルダが存在するかをみる
            If FolderExists(pathDstFile) Then
                ' The destination must lose its read-only or hidden flags before File.Copy is
                ' allowed to overwrite it.
                Dim fi As FileInfo = New FileInfo(astrDistFilePath)

                '対象のファイルが読み取り専用になっている場合、読み取り専用解除
                '隠しファイルになっている場合、隠しファイル解除
                If fi.Exists Then
                    If (fi.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        fi.Attributes = FileAttributes.Normal
                    ElseIf (fi.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
                        fi.Attributes = FileAttributes.Normal
                    End If
                End If
            Else
                'フォルダを作る
                CreateFolder(pathDstFile)
            End If

            ' The whole source is read once before the flag is set, and the text is discarded.
            ' This makes an access-denied error on the source report as a read failure (S1DSM1002E
            ' with the source folder). A missing source raises FileNotFoundException here, which
            ' the generic catch reports as S1DSM1006E.
            File.ReadAllText(astrSrcFilePath)

            ' From here on, an access-denied error is blamed on the destination (S1DSM1003E with
            ' the destination folder).
            IsDistWrite = True

            ' overwrite True replaces an existing destination, which is why its flags were cleared
            ' beforehand.
            File.Copy(astrSrcFilePath, astrDistFilePath, overwrite:=True)

            ' The copy carries over the source's attributes, so a read-only or hidden source would
            ' leave the same flags on the destination. They are reset again here.
            Dim fileinfo As FileInfo = New FileInfo(astrDistFilePath)

            '対象のファイルが読み取り専用になっている場合、読み取り専用解除
            '隠しファイルになっている場合、隠しファイル解除
            If (fileinfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                fileinfo.Attributes = FileAttributes.Normal
            ElseIf (fileinfo.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
                fileinfo.Attributes = FileAttributes.Normal
            End If

            '作成日更新
            File.SetCreationTime(astrDistFilePath, Now)
            ' Both stamps are set to the moment of copying. Now is read twice, so the two times
            ' can differ slightly.
            File.SetLastWriteTime(astrDistFilePath, Now)
        Catch ex As UnauthorizedAccessException
            If IsDistWrite Then
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1003E,
                                                                   astrFileName,
                                                                   GetDSDataPath(astrDistFilePath)), ex)
            Else
                ' This branch runs only when the failure came from reading the source, before
                ' IsDistWrite was set.
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E,
                                                                   astrFileName,
                                                                   GetDSDataPath(astrSrcFilePath)), ex)
            End If
        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1006E,
                                                               astrFileName),
                                          ex, True)
        End Try

    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' ファイルの削除
    ''' <para>
    ''' 戻り値：なし
    ''' </para>
    ''' </summary>
    ''' <param name="astrFilePath">削除対象のファイルパス</param> 
    ''' <param name="astrFileName">ファイル名</param>
    ''' ----------------------------------------------------------------------------
    Friend Shared Sub DeleteFile(ByVal astrFilePath As String, Optional ByVal astrFileName As String = "情報")

        '--------------------------------------------------------------------------
        ' ファイル削除
        '--------------------------------------------------------------------------
        Try
            ' A path that does not exist is a silent no-op, not an error.
            Dim fi As FileInfo = New FileInfo(astrFilePath)

            If fi.Exists Then
                '対象のファイルが読み取り専用になっている場合、読み取り専用解除
                '隠しファイルになっている場合、隠しファイル解除
                If (fi.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    ' File.Delete raises UnauthorizedAccessException on a read-only file, so the
                    ' flags are cleared first.
                    fi.Attributes = FileAttributes.Normal
                ElseIf (fi.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
                    fi.Attributes = FileAttributes.Normal
                End If

                File.Delete(astrFilePath)
            End If
        Catch ex As UnauthorizedAccessException
            ' Delete failures use their own pair of IDs: S1DSM1004E for access denied and
            ' S1DSM1007E for everything else.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1004E,
                                                               astrFileName,
                                                               GetDSDataPath(astrFilePath)), ex)
        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1007E,
                                                               astrFileName),
                                          ex, True)
        End Try

    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' フォルダ作成
    ''' <para>
    ''' 戻り値：なし
    ''' </para>
    ''' </summary>
    ''' <param name="astrFolderPath">作成フォルダパス</param> 
    ''' <param name="astrFolderName">フォルダ名(エラーメッセージ表示用)</param>
    ''' ----------------------------------------------------------------------------
    Friend Shared Sub CreateFolder(ByVal astrFolderPath As String, Optional ByVal astrFolderName As String = "情報")

        Try
            ' CreateDirectory also creates any missing parent folders and does nothing when the
            ' folder already exists.
            My.Computer.FileSystem.CreateDirectory(astrFolderPath)
        Catch ex As UnauthorizedAccessException
            ' The callers in this class pass only a path, so these messages show the default
            ' display name.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1003E,
                                                               astrFolderName,
                                                               GetDSDataPath(astrFolderPath)), ex)
        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1006E,
                                                               astrFolderName),
                                          ex, True)
        End Try

    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' フォルダを削除
    ''' <para>
    ''' 戻り値：なし
    ''' </para>
    ''' </summary>
    ''' <param name="astrFolderPath">削除対象のフォルダパス</param> 
    ''' <param name="astrFolderName">フォルダ名(エラーメッセージ表示用)</param>
    ''' ----------------------------------------------------------------------------
    Friend Shared Sub DeleteFolder(ByVal astrFolderPath As String, Optional ByVal astrFolderName As String = "情報")

        Try
            ' Recursive True removes all files and subfolders. A missing folder raises
            ' DirectoryNotFoundException, which is reported as S1DSM1007E.
            Directory.Delete(astrFolderPath, True)
        Catch ex As UnauthorizedAccessException
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1004E,
                                                               astrFolderName,
                                                               GetDSDataPath(astrFolderPath)), ex)
        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1007E,
                                                               astrFolderName),
                                          ex, True)
        End Try

    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' ファイルパス取得
    ''' <para>
    ''' 戻り値：フォルダ内のファイルリスト
    ''' </para>
    ''' </summary>
    ''' <param name="astrFolderPath">取得対象のフォルダパス</param>
    ''' <param name="astrFileNameFormat">ファイル名条件</param>
    ''' <param name="astrFolderName">フォルダ名(エラーメッセージ表示用)</param>
    ''' ----------------------------------------------------------------------------
    Friend Shared Function GetFiles(ByVal astrFolderPath As String,
                               ByVal astrFileNameFormat As String,
                               Optional ByVal astrFolderName As String = "情報",
                               Optional searchTopLevelOnly As Boolean = True) As IList(Of String)
        Dim files As IList(Of String) = Nothing

        Try
            ' A folder that does not exist yields an empty list rather than an error.
            If Directory.Exists(astrFolderPath) Then
                If searchTopLevelOnly Then
                    ' astrFileNameFormat is a wildcard such as "*.csv".
                    ' My.Computer.FileSystem.GetFiles returns a read-only collection, so callers
                    ' cannot add to it, whereas the missing-folder branch returns a List they can
                    ' modify.
                    files = My.Computer.FileSystem.GetFiles(
                        astrFolderPath,
                        FileIO.SearchOption.SearchTopLevelOnly,
                        astrFileNameFormat)
                Else
                    ' With searchTopLevelOnly False, every subfolder is searched and full paths
                    ' from all levels come back in one list.
                    files = My.Computer.FileSystem.GetFiles(
                        astrFolderPath,
                        FileIO.SearchOption.SearchAllSubDirectories,
                        astrFileNameFormat)
                End If
            Else
                files = New List(Of String)
            End If
        Catch ex As UnauthorizedAccessException
            ' Access denied while listing is treated as a read failure, reported with the folder's
            ' parent.
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E,
                                                                  astrFolderName,
                                                                  GetDSDataPath(astrFolderPath)), ex)
        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E,
                                                                  astrFolderName),
                                          ex, True)
        End Try

        Return files

    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' ファイルの存在確認をする。
    ''' <para>
    ''' 戻り値：ファイルが存在する場合は True、存在しない場合は False
    ''' </para>
    ''' </summary>
    ''' <param name="astrFilePath">存在確認をするファイルパス</param> 
    ''' <param name="astrFileName">ファイル名</param>
    ''' ----------------------------------------------------------------------------
    Friend Shared Function FileExists(ByVal astrFilePath As String, Optional ByVal astrFileName As String = "情報") As Boolean
        Dim blnExists As Boolean = False

        Try
            ' File.Exists returns False for empty, invalid or inaccessible paths rather than
            ' throwing.
            blnExists = File.Exists(astrFilePath)
        Catch ex As UnauthorizedAccessException
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E,
                                                               astrFileName,
                                                               GetDSDataPath(astrFilePath)), ex)
        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E,
                                                               astrFileName),
                                          ex, True)
        End Try


        Return blnExists

    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' フォルダの存在確認をする。
    ''' <para>
    ''' 戻り値：フォルダが存在する場合は True、存在しない場合は False
    ''' </para>
    ''' </summary>
    ''' <param name="astrFolderPath">存在確認をするフォルダパス</param> 
    ''' <param name="astrFolderName">フォルダ名(エラーメッセージ表示用)</param>
    ''' ----------------------------------------------------------------------------
    Friend Shared Function FolderExists(ByVal astrFolderPath As String, Optional ByVal astrFolderName As String = "情報") As Boolean
        Dim blnExists As Boolean = False

        Try
            ' CreateFile, CreateFileEnc, CopyFile and SetFolderNameBango use this test to decide
            ' whether to create or renumber a folder.
            blnExists = Directory.Exists(astrFolderPath)
        Catch ex As UnauthorizedAccessException
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E,
                                                               astrFolderName,
                                                               GetDSDataPath(astrFolderPath)), ex)
        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E,
                                                               astrFolderName),
                                          ex, True)
        End Try

        Return blnExists

    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' ファイル情報を取得する。
    ''' <para>
    ''' 戻り値：ファイル情報
    ''' </para>
    ''' </summary>
    ''' <param name="astrFilePath">存在確認をするファイルパス</param> 
    ''' <param name="astrFileName">ファイル名</param>
    ''' ----------------------------------------------------------------------------
    Friend Shared Function GetFileInfo(ByVal astrFilePath As String, Optional ByVal astrFileName As String = "情報") As System.IO.FileInfo
        Dim fileinfo As System.IO.FileInfo = Nothing

        Try
            ' Errors map as in ReadFile: access denied to S1DSM1002E, a missing file to
            ' S1DSM1010E, and everything else to S1DSM1005E.
            fileinfo = My.Computer.FileSystem.GetFileInfo(astrFilePath)
        Catch ex As UnauthorizedAccessException
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1002E,
                                                               astrFileName,
                                                               GetDSDataPath(astrFilePath)), ex)
        Catch ex As FileNotFoundException
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1010E,
                                                               Path.GetFileName(astrFilePath),
                                                               astrFilePath), ex)
        Catch ex As Exception
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E,
                                                               astrFileName),
                                          ex, True)
        End Try

        Return fileinfo

    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' メッセージ用フォルダパス取得
    ''' <para>
    ''' 戻り値：メッセージ用フォルダパス
    ''' </para>
    ''' </summary>
    ''' <param name="astrPath">処理フォルダパス</param>
    ''' ----------------------------------------------------------------------------
    Friend Shared Function GetDSDataPath(ByVal astrPath As String) As String
        ' Builds the folder shown in error messages, falling back to the input path whenever no
        ' parent can be found.
        Dim strPath As String = String.Empty

        'エラーメッセージ表示用のパス
        strPath = astrPath

        Try
            ' "C:\out\a.txt" gives "C:\out". For a root such as "C:\", GetParent returns Nothing;
            ' the resulting NullReferenceException lands in the bare Catch and "C:\" itself is
            ' returned. An empty path likewise falls back to itself.
            strPath = Directory.GetParent(astrPath).FullName
        Catch ex As FileNotFoundException
            Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1010E,
                                                               Path.GetFileName(astrPath),
                                                               astrPath), ex)
        Catch ' No need to handle any other exception.
        End Try

        Return strPath

    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' フォルダ連番処理
    ''' </summary>
    ''' <param name="astrPath">検索するパス</param>
    '''-----------------------------------------------------------------------------
    Friend Shared Function SetFolderNameBango(ByVal astrPath As String) As String

        ' The name is returned unchanged when no folder by that name exists.
        Dim strPath As String = astrPath
        '    フォルダが存在チェックする
        If FolderExists(strPath) Then
            Dim intCount As Integer = 1

            'フォルダに連番を付ける
            Do
                ' For example, if "C:\out" and "C:\out(1)" exist but "C:\out(2)" does not, the
                ' loop stops with intCount 2 and returns "C:\out(2)". Only the name is chosen;
                ' creating the folder is left to the caller.
                strPath = astrPath & "(" & intCount.ToString() & ")"
                If FolderExists(strPath) = False Then
                    Exit Do
                End If
                intCount = intCount + 1
            Loop
        End If

        Return strPath

    End Function

    ''' <summary>
    ''' Fits a byte array to exactly newSize bytes for use as a key or IV. The result starts zeroed.
    ''' Shorter input is copied to the front and the rest stays zero; longer input is folded in by
    ''' XOR, wrapping back to index 0.
    ''' </summary>
    Private Shared Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte()
        Dim newBytes(newSize - 1) As Byte
        ' Input of equal length also takes this branch and is copied straight through.
        If bytes.Length <= newSize Then
            For i As Integer = 0 To bytes.Length - 1
                newBytes(i) = bytes(i)
            Next
        Else
            Dim j As Integer = 0
            For i As Integer = 0 To bytes.Length - 1
                ' XOR with the zeroed start leaves the first pass as a plain copy. For example, 20
                ' bytes into 16 copies bytes 0 to 15, then XORs bytes 16 to 19 into positions 0 to
                ' 3.
                newBytes(j) = newBytes(j) Xor bytes(i)
                j = j + 1
                If j >= newBytes.Length Then
                    j = 0
                End If
            Next
        End If
        Return newBytes
    End Function
End Class
