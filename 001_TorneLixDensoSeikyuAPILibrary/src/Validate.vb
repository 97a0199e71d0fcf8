' Validates the input fields of the API calls, and checks the files and directories those calls
' use. Each public Validate* method chains small checks with OrElse, so evaluation stops at the
' first failure. That makes the order of checks significant. Each failing check reports through
' SetComResult into the caller's shared CommonResult: it sets the result to Error, the message ID
' and a formatted message. A later failure overwrites an earlier one, but short-circuiting means
' only one failure is normally recorded. Most of the small checks let Nothing pass, so a null is
' rejected only when IsBlank or IsNothing runs first. The directory checks turn access errors into
' results and rethrow other exceptions as DataAccessException.
Option Strict On

Imports System.Globalization
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports TorneLix.DensoSeikyuAPILibrary.Enum
Imports TorneLix.DensoSeikyuAPILibrary.ResultClass

''' <summary>
''' Shared-only helpers. Every check takes the caller's CommonResult and writes into it only on
''' failure, so a passing run leaves whatever the object already held.
''' </summary>
Friend Class Validate
    ''' <summary>
    ''' The *_LENGTH constants serve two purposes. Where they go to IsDefinedLength they are exact
    ''' lengths; where they go to IsOverMaxLength they are upper bounds. Both count UTF-16 chars,
    ''' not bytes.
    ''' </summary>
    Private Const JIGYOSHO_BANGO_LENGTH As Integer = 10
    Private Const SEIKYUSAKI_TODOHUKEN_BANGO_LENGTH As Integer = 2
    ''' <summary>
    ''' Also reused by IsDateTime, because 14 is exactly the length of the "yyyyMMddHHmmss" pattern.
    ''' </summary>
    Private Const USER_ID_LENGTH As Integer = 14
    Private Const OSHIRASE_NO_LENGTH As Integer = 16
    Private Const TOTATSU_NO_LENGTH As Integer = 19
    Private Const TSUCHI_BUNSHO_NO_LENGTH As Integer = 20
    Private Const SHORI_TAISHO_NENGETSU_LENGTH As Integer = 6
    ''' <summary>
    ''' An exact length of 1 on Integer.ToString limits the attached-file number to a single
    ''' character, 0 through 9.
    ''' </summary>
    Private Const TENPU_FILE_BUNGO_LENGTH As Integer = 1
    Private Const FILE_NAME_LENGTH As Integer = 100
    Private Const MANUAL_ID_LENGTH As Integer = 5
    Private Const FILE_PATH_LENGTH As Integer = 256
    Private Const VERSION_BANGO_LENGTH As Integer = 10
    Private Const VERSION_BANGO_REGEX As String = "^[0-9]{1,2}[.][0-9]{1,2}[.][0-9]{1,2}-[0-9]$"
    ''' <summary>
    ''' Only shown to the user inside the S1DSM3014E message; matching always uses
    ''' VERSION_BANGO_REGEX.
    ''' </summary>
    Private Const VERSION_BANGO_REGEX_DISPLAY As String = "#0.#0.#0-0"
    Private Const NUMERIC_REGEX As String = "^[0-9]+$"
    Private Const ALPH_NUMERIC_REGEX As String = "^[a-zA-Z0-9]+$"
    ''' <summary>
    ''' A line-break token inside message labels. SetComResult replaces it with Environment.NewLine
    ''' after formatting.
    ''' </summary>
    Private Const CRLF As String = "~CR"

    ''' <summary>
    ''' 事業所番号妥当性チェック
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="doIsBlankFlag">必須チェックを行うかの指定</param>
    ''' <param name="condition">条件</param>
    ''' <param name="ignoreSpaceFrag">半角全角スペースのみの場合はブランク判定！！</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateJigyoshoBango(ByVal checkStr As String, comResult As CommonResult,
                                                 Optional ByVal doIsBlankFlag As Boolean = False, Optional ByVal condition As String = Nothing, Optional ByVal ignoreSpaceFrag As Boolean = False) As Boolean
        Const itemNm As String = "事業所番号"
        ' With doIsBlankFlag False, Nothing passes, because IsDefinedLength and IsAlphaNumeric
        ' both accept null. An empty string still fails the length check, since 0 is not 10.
        If (doIsBlankFlag AndAlso IsBlank(checkStr, comResult, itemNm, condition, ignoreSpaceFrag)) OrElse
            (Not IsDefinedLength(checkStr, JIGYOSHO_BANGO_LENGTH, comResult, itemNm)) OrElse
            (Not IsAlphaNumeric(checkStr, comResult, itemNm)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 請求先都道府県番号妥当性チェック
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="doIsBlankFlag">必須チェックを行うかの指定</param>
    ''' <param name="condition">条件</param>
    ''' <param name="ignoreSpaceFrag">半角全角スペースのみの場合はブランク判定！！</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateSeikyusakiTodohukenBango(ByVal checkStr As String, comResult As CommonResult,
                                                            ByVal Optional doIsBlankFlag As Boolean = False, ByVal Optional condition As String = Nothing, Optional ByVal ignoreSpaceFrag As Boolean = False) As Boolean
        Const itemNm As String = "請求先都道府県番号"
        ' Exactly two ASCII digits: "13" passes, "1" fails length with S1DSM3005E, and "1A" fails
        ' the digit check with S1DSM3006E.
        If (doIsBlankFlag AndAlso IsBlank(checkStr, comResult, itemNm, condition, ignoreSpaceFrag)) OrElse
            (Not IsDefinedLength(checkStr, SEIKYUSAKI_TODOHUKEN_BANGO_LENGTH, comResult, itemNm)) OrElse
            (Not IsNumeric(checkStr, comResult, itemNm)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' ユーザIdのチェックを行う
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateUserID(ByVal checkStr As String, comResult As CommonResult) As Boolean
        Const itemNm As String = "ユーザID"
        ' There is no blank check here, so Nothing passes both checks. An empty string is not over
        ' length, but it fails IsAlphaNumeric, because that pattern needs at least one character.
        If (IsOverMaxLength(checkStr, USER_ID_LENGTH, comResult, itemNm)) OrElse
            (Not IsAlphaNumeric(checkStr, comResult, itemNm)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' お知らせ番号のチェックを行う
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="ignoreSpaceFrag">半角全角スペースのみの場合はブランク判定！！</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateOshiraseBango(ByVal checkStr As String, comResult As CommonResult,
                                                 Optional ByVal ignoreSpaceFrag As Boolean = False) As Boolean
        Const itemNm As String = "お知らせ番号"
        ' The blank check always runs here, with no condition, so a missing value reports
        ' S1DSM3001E before any length check.
        If (IsBlank(checkStr, comResult, itemNm, Nothing, ignoreSpaceFrag)) OrElse
            (Not IsDefinedLength(checkStr, OSHIRASE_NO_LENGTH, comResult, itemNm)) OrElse
            (Not IsAlphaNumeric(checkStr, comResult, itemNm)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 到達番号のチェックを行う
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="doIsBlankFlag">必須チェックを行うか(True:行う/False:行わない)</param>
    ''' <param name="ignoreSpaceFrag">半角全角スペースのみの場合はブランク判定！！</param>
    ''' <param name="torikeshiFrag">エラーのメッセージの名称切り替え用のフラグ</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateTotatsuBango(ByVal checkStr As String, comResult As CommonResult,
                                                Optional ByVal doIsBlankFlag As Boolean = False, Optional ByVal ignoreSpaceFrag As Boolean = False, Optional ByVal torikeshiFrag As Boolean = False) As Boolean
        Dim itemNm As String = Nothing

        ' The flag changes only the item name shown in error messages; the rules checked stay the
        ' same.
        If torikeshiFrag Then
            itemNm = "取消到達番号"
        Else
            itemNm = "到達番号"
        End If

        ' Exactly 19 ASCII digits are required. A 19-character value containing a letter passes
        ' length and then fails the digit check.
        If (doIsBlankFlag AndAlso IsBlank(checkStr, comResult, itemNm, Nothing, ignoreSpaceFrag)) OrElse
           (Not IsDefinedLength(checkStr, TOTATSU_NO_LENGTH, comResult, itemNm)) OrElse
           (Not IsNumeric(checkStr, comResult, itemNm)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 通知文書番号のチェックを行う
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="doIsBlankFlag">必須チェックを行うか</param>
    ''' <param name="ignoreSpaceFrag">半角全角スペースのみの場合はブランク判定！！</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateTsuchiBunshoBango(ByVal checkStr As String, comResult As CommonResult,
                                                     Optional ByVal doIsBlankFlag As Boolean = False, Optional ByVal ignoreSpaceFrag As Boolean = False) As Boolean
        Const itemNm As String = "通知文書番号"
        If (doIsBlankFlag AndAlso IsBlank(checkStr, comResult, itemNm, Nothing, ignoreSpaceFrag)) OrElse
           (Not IsDefinedLength(checkStr, TSUCHI_BUNSHO_NO_LENGTH, comResult, itemNm)) OrElse
           (Not IsNumeric(checkStr, comResult, itemNm)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 処理対象年月のチェックを行う
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateShoriTaishoNengetsu(ByVal checkStr As String, comResult As CommonResult) As Boolean
        Const itemNm As String = "処理対象年月"
        ' All the work is in IsDate. A null value passes, because IsDate skips every check when
        ' the input is Nothing.
        If (Not IsDate(checkStr, comResult, itemNm)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 通知文書番号リストのチェックを行う
    ''' </summary>
    ''' <param name="checkList">チェック対象のリスト</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateTsuchiBunshoBangoList(ByVal checkList As List(Of String), comResult As CommonResult) As Boolean
        Const itemNm As String = "通知文書番号リスト"
        ' The list itself is checked first: null gives S1DSM3001E and an empty list gives
        ' S1DSM3003E. Only then are the elements examined.
        If IsNothing(checkList, comResult, itemNm) OrElse
           IsBlankList(checkList, comResult, itemNm) Then
            Return False
        End If

        For Each checkStr As String In checkList
            ' Blank checking is forced on for each element, so a Nothing or whitespace-only entry
            ' fails. The loop returns at the first bad element, so comResult describes only that
            ' one.
            If Not ValidateTsuchiBunshoBango(checkStr, comResult, True) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' お知らせ番号リストのチェックを行う
    ''' </summary>
    ''' <param name="checkList">チェック対象のリスト</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateOshiraseBangoList(ByVal checkList As List(Of String), comResult As CommonResult) As Boolean
        Const itemNm As String = "お知らせ番号リスト"
        If IsNothing(checkList, comResult, itemNm) OrElse
           IsBlankList(checkList, comResult, itemNm) Then
            Return False
        End If

        For Each checkStr As String In checkList
            ' ValidateOshiraseBango always checks blank, so each element must be non-empty, 16
            ' characters long and alphanumeric.
            If Not ValidateOshiraseBango(checkStr, comResult) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' 添付ファイル枝番のチェックを行う
    ''' </summary>
    ''' <param name="checkInt">チェック対象の数値</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateTenpuFileBango(ByVal checkInt As Integer, comResult As CommonResult) As Boolean
        Const itemNm As String = "添付ファイル番号"
        ' The check works on the decimal text of the value: 3 gives "3" and passes, while 12 gives
        ' "12" and -1 gives "-1", both failing the one-character length check with S1DSM3005E.
        If IsNothing(checkInt, comResult, itemNm) OrElse
           Not IsDefinedLength(checkInt.ToString, TENPU_FILE_BUNGO_LENGTH, comResult, itemNm) OrElse
           Not IsNumeric(checkInt.ToString, comResult, itemNm) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' ファイル名のチェックを行う
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateFileName(ByVal checkStr As String, comResult As CommonResult) As Boolean
        Const itemNm As String = "ファイル名"
        ' Shift_JIS representability is checked before length, so a name with unsupported
        ' characters reports those characters even if it is also too long. The 100 limit counts
        ' chars.
        If (IsBlank(checkStr, comResult, itemNm)) OrElse
           (Not IsSjisChars(checkStr, comResult, itemNm)) OrElse
           (IsOverMaxLength(checkStr, FILE_NAME_LENGTH, comResult, itemNm)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' マニュアルIDのチェックを行う
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateManualID(ByVal checkStr As String, comResult As CommonResult) As Boolean
        Const itemNm As String = "マニュアルID"
        ' Required, exactly five characters, ASCII letters or digits only.
        If (IsBlank(checkStr, comResult, itemNm)) OrElse
           (Not IsDefinedLength(checkStr, MANUAL_ID_LENGTH, comResult, itemNm)) OrElse
           (Not IsAlphaNumeric(checkStr, comResult, itemNm)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 復号対象ファイルのチェックを行う
    ''' </summary>
    ''' <param name="checkObj">チェック対象のストリーム</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateFukugoFile(ByVal checkObj As Stream, comResult As CommonResult) As Boolean
        Const itemNm As String = "復号対象ファイル"
        ' Only null is rejected; the stream's position, length and readability are not examined.
        If IsNothing(checkObj, comResult, itemNm) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 復号先一時ディレクトリのチェックを行う
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateFukugoTempDir(ByVal checkStr As String, comResult As CommonResult) As Boolean
        Const itemNm As String = "復号先一時ディレクトリパス"
        ' IsEmptyDirectory is reached only after the existence check passes. Either directory
        ' check can throw DataAccessException instead of returning False.
        If (IsBlank(checkStr, comResult, itemNm)) OrElse
           (Not IsExistenceDirectory(checkStr, comResult, itemNm)) OrElse
           (Not IsEmptyDirectory(checkStr, comResult, itemNm)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 送信ファイルパスリストのチェックを行う
    ''' </summary>
    ''' <param name="checkList">チェック対象のリスト</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateSoshinFilePathList(ByVal checkList As List(Of String), comResult As CommonResult) As Boolean
        Const itemNm As String = "送信ファイルパスリスト"
        ' Only the list is checked for null or emptiness; its entries are not validated here.
        If IsNothing(checkList, comResult, itemNm) OrElse
           IsBlankList(checkList, comResult, itemNm) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 送信ファイルパスのチェックを行う
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateSoshinFilePath(ByVal checkStr As String, comResult As CommonResult) As Boolean
        Const itemNm As String = "ファイルパス"
        Const CSV_EXTENSION As String = ".csv"

        ' The extension test trims the path and lowercases its last four characters, so "DATA.CSV"
        ' and "a.csv " pass. The 256-character limit is then applied to the untrimmed string.
        If (IsBlank(checkStr, comResult, itemNm)) OrElse
           (Not IsSjisChars(checkStr, comResult, itemNm)) OrElse
           (Not IsExtension(checkStr, comResult, CSV_EXTENSION, itemNm)) OrElse
           (IsOverMaxLength(checkStr, FILE_PATH_LENGTH, comResult, itemNm)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' バージョン番号のチェックを行う
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateVersionBango(ByVal checkStr As String, comResult As CommonResult) As Boolean
        Const itemNm As String = "バージョン番号"
        ' The pattern allows at most VERSION_BANGO_LENGTH (10) characters, as in "12.34.56-7".
        ' "1.2.3-4" also matches, while "1.2.3" fails for lack of the one-digit suffix.
        If (IsBlank(checkStr, comResult, itemNm)) OrElse
           (IsOverMaxLength(checkStr, VERSION_BANGO_LENGTH, comResult, itemNm)) OrElse
           (Not IsRegex(checkStr, comResult, itemNm, VERSION_BANGO_REGEX, VERSION_BANGO_REGEX_DISPLAY)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 指定されたファイルの存在を確認する
    ''' </summary>
    ''' <param name="checkStr"></param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <returns>妥当性 True = OK、False = NG</returns>
    Friend Shared Function ValidateExistFilePath(ByVal checkStr As String, comResult As CommonResult) As Boolean
        Const itemNm As String = "ファイルパス"
        ' No blank check runs first: a Nothing path passes, while a non-existent path both sets
        ' S1DSM3011E and writes a log entry.
        If (Not IsExistenceFile(checkStr, comResult, itemNm)) Then
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' 指定されたファイルのハッシュ値チェック
    ''' </summary>
    ''' <param name="checkStr"></param>
    ''' <param name="hashCode"></param>
    ''' <param name="comResult"></param>
    ''' <returns></returns>
    Friend Shared Function ValidateHashCode(ByVal checkStr As String, ByVal hashCode As String, comResult As CommonResult) As Boolean
        ' The hash is computed from the string checkStr itself, by way of its UTF-8 bytes, not
        ' from the contents of a file at that path. The comparison is case-sensitive against
        ' lowercase hex.
        If Not IsEqualsHash(checkStr, hashCode, comResult) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' NULLチェックを行う
    ''' </summary>
    ''' <param name="checkObject">チェック対象のオブジェクト</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="name">項目名</param>
    ''' <param name="condition">条件</param>
    ''' <returns>妥当性 True = NULL、False = NULL以外</returns>
    Friend Shared Function IsNothing(ByVal checkObject As Object, comResult As CommonResult, ByVal name As String,
                                     ByVal Optional condition As String = Nothing) As Boolean
        ' With no condition the message is S1DSM3001E, taking only the item name. With a condition
        ' it is S1DSM3002E, taking the condition and then the name as format arguments.
        If condition Is Nothing Then
            If checkObject Is Nothing Then
                SetComResult(comResult, MessageID.S1DSM3001E, name)
                Return True
            End If
        Else
            If checkObject Is Nothing Then
                SetComResult(comResult, MessageID.S1DSM3002E, condition, name)
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' ブランクチェックを行う
    ''' 半角全角スペース、全角スペース、タブ制御をチェックする
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="name">項目名</param>
    ''' <param name="condition">条件</param>
    ''' <param name="ignoreSpaceFrag">半角全角スペースのみの場合はブランク判定！！</param>
    ''' <returns>妥当性 True = ブランク、False = ブランク以外</returns>
    Friend Shared Function IsBlank(ByVal checkStr As String, comResult As CommonResult, ByVal name As String,
                                   ByVal Optional condition As String = Nothing, Optional ByVal ignoreSpaceFrag As Boolean = False) As Boolean
        ' When ignoreSpaceFrag is True, only Nothing or "" count as blank, so "   " passes. When
        ' it is False, IsNullOrWhiteSpace also treats strings of spaces, tabs or full-width spaces
        ' as blank.
        If condition Is Nothing Then
            If ignoreSpaceFrag Then
                If String.IsNullOrEmpty(checkStr) Then
                    SetComResult(comResult, MessageID.S1DSM3001E, name)
                    Return True
                End If
            Else
                If String.IsNullOrEmpty(checkStr) OrElse
                    String.IsNullOrWhiteSpace(checkStr) Then
                    SetComResult(comResult, MessageID.S1DSM3001E, name)
                    Return True
                End If
            End If
        Else
            If ignoreSpaceFrag Then
                If String.IsNullOrEmpty(checkStr) Then
                    SetComResult(comResult, MessageID.S1DSM3002E, condition, name)
                    Return True
                End If
            Else
                If String.IsNullOrEmpty(checkStr) OrElse
                    String.IsNullOrWhiteSpace(checkStr) Then
                    SetComResult(comResult, MessageID.S1DSM3002E, condition, name)
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' ブランクチェックを行う
    ''' </summary>
    ''' <param name="checkList">チェック対象のリスト</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="name">項目名</param>
    ''' <returns>妥当性 True = ブランク、False = ブランク以外</returns>
    Friend Shared Function IsBlankList(ByVal checkList As List(Of String), comResult As CommonResult, ByVal name As String) As Boolean
        ' Nothing returns False here, so callers pair this check with IsNothing to reject a null
        ' list.
        If (Not checkList Is Nothing) AndAlso checkList.Count = 0 Then
            SetComResult(comResult, MessageID.S1DSM3003E, name)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' ブランクチェックを行う
    ''' </summary>
    ''' <param name="checkDic">チェック対象のDictionary(Of String, String)</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="name">項目名</param>
    ''' <returns>妥当性 True = ブランク、False = ブランク以外</returns>
    Friend Shared Function IsBlankList(ByVal checkDic As Dictionary(Of String, String), comResult As CommonResult, ByVal name As String) As Boolean
        ' Same rule as the List overload: only a non-null dictionary with zero entries is reported
        ' as blank.
        If (Not checkDic Is Nothing) AndAlso checkDic.Count = 0 Then
            SetComResult(comResult, MessageID.S1DSM3003E, name)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' 文字列の最大長チェックを行う
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="maxLength">最大長</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="name">項目名</param>
    ''' <returns>妥当性 True = 最大値を超過している、False = 最大値を超過していない</returns>
    Friend Shared Function IsOverMaxLength(ByVal checkStr As String, ByVal maxLength As Integer, comResult As CommonResult, ByVal name As String) As Boolean
        ' Nothing is treated as not over the limit. Length counts UTF-16 code units, so a
        ' surrogate-pair character uses two of the allowed places.
        If checkStr Is Nothing Then
            Return False
        End If
        ' The limit is inclusive: a 14-character user ID passes and a 15-character one fails. The
        ' limit value becomes the second format argument of S1DSM3004E.
        If checkStr.Length > maxLength Then
            SetComResult(comResult, MessageID.S1DSM3004E, name, maxLength.ToString)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 文字列の桁数チェックを行う
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="definedLength">定義された桁数</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="name">項目名</param>
    ''' <returns>妥当性 True = 桁数が一致、False = 桁数が一致しない</returns>
    Friend Shared Function IsDefinedLength(ByVal checkStr As String, ByVal definedLength As Integer, comResult As CommonResult, ByVal name As String) As Boolean
        ' Nothing passes, so a required field must be caught by IsBlank before this check.
        If checkStr Is Nothing Then
            Return True
        End If
        If checkStr.Length <> definedLength Then
            SetComResult(comResult, MessageID.S1DSM3005E, name, definedLength.ToString)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 数字のチェックを行う
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="name">項目名</param>
    ''' <returns>妥当性 True = 数字のみ、False = 数字のみではありません</returns>
    Friend Shared Function IsNumeric(ByVal checkStr As String, comResult As CommonResult, ByVal name As String) As Boolean
        If checkStr Is Nothing Then
            Return True
        End If
        ' [0-9] matches ASCII digits only, so full-width digits fail. The + needs at least one
        ' character, so "" fails too.
        If Not Regex.IsMatch(checkStr, NUMERIC_REGEX) Then
            SetComResult(comResult, MessageID.S1DSM3006E, name)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 英数字かチェックを行う
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="name">項目名</param>
    ''' <returns>妥当性 True = 英数字のみ、False = 英数字のみではありません</returns>
    Friend Shared Function IsAlphaNumeric(ByVal checkStr As String, comResult As CommonResult, ByVal name As String) As Boolean
        If checkStr Is Nothing Then
            Return True
        End If
        ' Only ASCII letters and digits match. Hyphens, spaces, full-width characters and "" all
        ' fail with S1DSM3007E.
        If Not Regex.IsMatch(checkStr, ALPH_NUMERIC_REGEX) Then
            SetComResult(comResult, MessageID.S1DSM3007E, name)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Shift_JIS(JIS第2水準)の範囲に収まるかを確認する。範囲外の文字が存在するとエラー扱い
    ''' </summary>
    ''' <param name="checkStr">チェック対象の文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="name">項目名</param>
    ''' <returns>妥当性 True = 正常、False = Shift_JISの範囲外文字発見</returns>
    Friend Shared Function IsSjisChars(ByVal checkStr As String, comResult As CommonResult, ByVal name As String) As Boolean
        ' The string is encoded to Shift_JIS and decoded back. Any character that does not survive
        ' this round trip differs from the original at the same index. Each distinct offending
        ' character is collected into sjisStr, so repeats are listed once.
        If checkStr IsNot Nothing Then
            Dim txtList As New ArrayList()
            Dim sjisStr As New StringBuilder()
            '文字列をShift_JISで変換し直した文字列を取得
            Dim sjisci As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
            Dim decodedStr As String = sjisci.GetString(sjisci.GetBytes(checkStr))

            '文字列に存在するShift_JISの範囲外の文字を抽出
            'OSのバージョンを判定し、Win8の場合、異体字セレクタの文字をチェック対象にしない
            If IsAfterWindows8() Then   'OSがWin8以降の場合
                ' The loop variable is advanced inside the body by index += pairCnt. In VB this
                ' skips the low surrogate and any selector units that have already been consumed.
                For index As Integer = 0 To (checkStr.Length - 1)
                    'サロゲートペアが元文字列にあるかどうか（2文字分に該当）
                    Dim pairCnt As Integer = 0
                    If Char.IsSurrogatePair(checkStr, index) Then
                        pairCnt += 1
                    End If
                    '文字列切出し（サロゲートペアなら２文字、それ以外は１文字を切出し）
                    Dim tmpStr = checkStr.Substring(index, 1 + pairCnt)

                    'サロゲートペアの時＋異体字セレクタの時
                    '取り扱い不可となった、第2水準漢字の異体字セレクタ（サロゲートペア2文字＋異体字セレクタ2文字目分）
                    If index + pairCnt + 2 < checkStr.Length AndAlso
                        gfnIsVariationSelector(checkStr, index + pairCnt + 1) Then
                        ' Making pairCnt non-zero forces the unit to be reported below, whether or
                        ' not the base character round-trips. Two more units are also appended and
                        ' skipped.
                        pairCnt += 2    '次の文字判定をスキップする
                    End If

                    'JIS第二水準（S-JIS対応）、ひらがな、ふりがな、nbspなどを考慮
                    If pairCnt <> 0 OrElse tmpStr <> decodedStr.Substring(index, 1) Then
                        ' Duplicates are detected with tmpStr, the base character or pair. The
                        ' appended text may be longer, because it also includes the selector.
                        If sjisStr.ToString.IndexOf(tmpStr) < 0 Then
                            sjisStr.Append(checkStr.Substring(index, 1 + pairCnt))
                        End If
                        index += pairCnt
                    End If
                Next
            Else    'Win7以前の場合
                ' Before Windows 8, every surrogate pair is reported, and variation selectors are
                ' not treated specially.
                For index As Integer = 0 To (checkStr.Length - 1)
                    If Char.IsSurrogatePair(checkStr, index) Then
                        If sjisStr.ToString.IndexOf(checkStr.Substring(index, 2)) < 0 Then
                            sjisStr.Append(checkStr.Substring(index, 2))
                        End If

                        '異体字セレクタは判定しないものの、デコード後と同じと認識し破棄される文字への対応
                        'ひらがな、ふりがな
                    ElseIf checkStr.Substring(index, 1) <> decodedStr.Substring(index, 1) Then
                        If sjisStr.ToString.IndexOf(checkStr.Substring(index, 1)) < 0 Then
                            sjisStr.Append(checkStr.Substring(index, 1))
                        End If
                    End If
                Next
            End If

            '重複を除外し文字列を分割する
            Dim te = StringInfo.GetTextElementEnumerator(sjisStr.ToString())
            While te.MoveNext()
                txtList.Add(te.GetTextElement())
            End While

            Dim sbResult As New StringBuilder
            For Each c As String In txtList
                If sbResult.Length = 0 Then
                    sbResult.Append(c)
                Else
                    sbResult.Append("," & c)
                End If
            Next

            If sbResult.Length <> 0 Then
                SetComResult(comResult, MessageID.S1DSM3008E, name, sbResult.ToString)
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' 異体字セレクタ
    ''' </summary>
    ''' <param name="s">判定対象の文字列</param>
    ''' <param name="index">判定対象のインデックス</param>
    ''' <returns>異体字セレクタ=True / 上記以外=False</returns>
    Public Shared Function gfnIsVariationSelector(ByVal s As String, ByVal index As Integer) As Boolean
        ' A lone surrogate returns False before ConvertToUtf32 runs, since that call throws on an
        ' unpaired surrogate. A BMP char converts to a value below U+E0100, so it is False.
        If (Char.IsSurrogate(s, index) And Not Char.IsSurrogatePair(s, index)) Then
            gfnIsVariationSelector = False
        Else
            Dim u As Integer = Char.ConvertToUtf32(s, index)
            ' The range U+E0100 through U+E01EF is the Unicode Variation Selectors Supplement
            ' block, VS17 through VS256.
            If u >= Convert.ToInt32("E0100", 16) And u <= Convert.ToInt32("E01EF", 16) Then
                gfnIsVariationSelector = True
            Else
                gfnIsVariationSelector = False
            End If
        End If
    End Function


    ''' <summary>
    ''' 日付型（YYYYMM)妥当性チェック
    ''' </summary>
    ''' <param name="checkStr">チェックする文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="name">項目名</param>
    ''' <returns></returns>
    Friend Shared Function IsDate(ByVal checkStr As String, comResult As CommonResult, ByVal name As String) As Boolean

        ' Checks run in order: length 6, ASCII digits, then an exact "yyyyMM" parse. A six-digit
        ' value ending in 13 passes the first two checks and fails the parse with S1DSM3009E.
        If checkStr IsNot Nothing Then
            '文字列長チェック
            If (Not IsDefinedLength(checkStr, SHORI_TAISHO_NENGETSU_LENGTH, comResult, name)) Then
                Return False
            End If

            '数値変換
            If (Not IsNumeric(checkStr, comResult, name)) Then
                Return False
            End If

            ' A null provider means the current culture is used, and the parsed value is
            ' discarded; only success matters.
            If (Not DateTime.TryParseExact(checkStr,
                                            "yyyyMM",
                                            Nothing,
                                            DateTimeStyles.None,
                                            Nothing)) Then

                SetComResult(comResult, MessageID.S1DSM3009E, name)
                Return False
            End If
        End If

        Return True
    End Function


    ''' <summary>
    ''' 日時(年月日時分秒)妥当性チェック
    ''' </summary>
    ''' <param name="checkStr">チェックする文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="name">項目名</param>
    ''' <returns></returns>
    Friend Shared Function IsDateTime(ByVal checkStr As String, comResult As CommonResult, ByVal name As String) As Boolean

        ' Same three-step scheme as IsDate, with 14 digits and "yyyyMMddHHmmss", so an hour of 24
        ' or a minute of 60 fails with S1DSM3010E.
        If checkStr IsNot Nothing Then
            '文字列長チェック
            If (Not IsDefinedLength(checkStr, USER_ID_LENGTH, comResult, name)) Then
                Return False
            End If

            '数値変換
            If (Not IsNumeric(checkStr, comResult, name)) Then
                Return False
            End If

            If (Not DateTime.TryParseExact(checkStr,
                                            "yyyyMMddHHmmss",
                                            Nothing,
                                            DateTimeStyles.None,
                                            Nothing)) Then

                SetComResult(comResult, MessageID.S1DSM3010E, name)
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' ディレクトリの存在を確認する
    ''' </summary>
    ''' <param name="checkStr"></param>
    ''' <returns>妥当性 True ディレクトリが存在する False:存在しない</returns>
    ''' <remarks></remarks>
    Friend Shared Function IsExistenceDirectory(ByVal checkStr As String, comResult As CommonResult, ByVal dirName As String) As Boolean
        If checkStr IsNot Nothing Then
            ' Access denial becomes a normal S1DSM3013E result. Any other exception is rethrown
            ' wrapped in DataAccessException, so the caller gets an exception rather than False.
            Try
                If Not Directory.Exists(checkStr) Then
                    SetComResult(comResult, MessageID.S1DSM3011E, dirName, checkStr)
                    Return False
                End If
            Catch ex As UnauthorizedAccessException
                SetComResult(comResult, MessageID.S1DSM3013E,
                         dirName, checkStr)
                Return False
            Catch ex As Exception
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E, dirName), ex)
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' ディレクトリが空である 事に対するチェック
    ''' </summary>
    ''' <param name="checkStr"></param>
    ''' <returns>妥当性 True ディレクトリが空である False:空ではない</returns>
    ''' <remarks></remarks>
    Friend Shared Function IsEmptyDirectory(ByVal checkStr As String, comResult As CommonResult, ByVal dirName As String) As Boolean
        If checkStr IsNot Nothing Then
            Try
                ' Any file or subdirectory counts as an entry, so even a single hidden file makes
                ' the directory non-empty.
                If Directory.GetFileSystemEntries(checkStr).Count <> 0 Then
                    SetComResult(comResult, MessageID.S1DSM3012E, dirName, checkStr)
                    Return False
                End If
            Catch ex As UnauthorizedAccessException
                SetComResult(comResult, MessageID.S1DSM3013E,
                         dirName, checkStr)
                Return False
            Catch ex As Exception
                Throw New DataAccessException(MessageDialog.GetErrorMessage(MessageID.S1DSM1005E, dirName), ex)
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' ファイルの存在を確認する
    ''' </summary>
    ''' <param name="checkStr"></param>
    ''' <returns>妥当性 True ファイルが存在する False:存在しない</returns>
    ''' <remarks></remarks>
    Friend Shared Function IsExistenceFile(ByVal checkStr As String, comResult As CommonResult, ByVal fileName As String) As Boolean
        ' Besides setting S1DSM3011E, a missing file is logged through ErrorUtil.OutputLog,
        ' together with the version from VersionUtil.GetDSVersion.
        If checkStr IsNot Nothing Then
            If Not File.Exists(checkStr) Then
                SetComResult(comResult, MessageID.S1DSM3011E, fileName, checkStr)
                ' The ~CR token here is the same line-break marker used in message labels.
                Dim baseException As DataAccessException = New DataAccessException("ファイルが存在しない、または権限がありません~CR   ファイルパス：" & checkStr)
                ErrorUtil.OutputLog(ConstPath.GCstrLogFile, VersionUtil.GetDSVersion, baseException, "")
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' 指定されたファイルハッシュ値が一致する
    ''' </summary>
    ''' <param name="checkStr"></param>
    ''' <param name="hashCode"></param>
    ''' <param name="comResult"></param>
    ''' <returns>妥当性 True 一致 False:不一致</returns>
    ''' <remarks></remarks>
    Friend Shared Function IsEqualsHash(ByVal checkStr As String, hashCode As String, comResult As CommonResult) As Boolean
        ' A Nothing input falls through to the mismatch error. S1DSM3015E takes no arguments, so
        ' its label is used without formatting.
        If (Not checkStr Is Nothing) AndAlso String.Equals(GetSha256Hash(checkStr), hashCode) Then
            Return True
        End If

        SetComResult(comResult, MessageID.S1DSM3015E)
        Return False
    End Function

    ''' <summary>
    ''' ファイルの拡張子が一致する
    ''' </summary>
    ''' <param name="checkStr"></param>
    ''' <returns>妥当性 True 拡張子が一致する False:一致しない</returns>
    ''' <remarks></remarks>
    Private Shared Function IsExtension(ByVal checkStr As String, comResult As CommonResult, ByVal extension As String, ByVal name As String) As Boolean
        If checkStr Is Nothing Then
            Return True
        End If

        ' Only the last four characters are compared, which matches the length of ".csv". Right
        ' returns the whole string when it is shorter, so "csv" fails.
        If Not String.Equals(Right(checkStr.Trim, 4).ToLower, extension) Then
            SetComResult(comResult, MessageID.S1DSM3016E, name, extension)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 正規表現チェック
    ''' </summary>
    ''' <param name="checkStr">チェックする文字列</param>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="name">名称</param>
    ''' <returns></returns>
    Friend Shared Function IsRegex(ByVal checkStr As String, comResult As CommonResult,
                                   ByVal name As String, ByVal regexFormat As String, ByVal displayRegexFormat As String) As Boolean
        If checkStr IsNot Nothing Then
            ' The pattern supplies its own anchors. VERSION_BANGO_REGEX uses ^ and $, so the whole
            ' string must match.
            If Not Regex.IsMatch(checkStr, regexFormat) Then
                SetComResult(comResult, MessageID.S1DSM3014E, name, displayRegexFormat)
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' 成功、失敗共通処理
    ''' </summary>
    ''' <param name="comResult">IAPI共通部</param>
    ''' <param name="errorCode">エラーメッセージCD</param>
    ''' <param name="astrValueArray">値</param>
    ''' <remarks></remarks>
    Private Shared Sub SetComResult(comResult As CommonResult, ByVal errorCode As MessageID, ByVal ParamArray astrValueArray As String())
        ' The messageId is the enum member's name. The label's {0}, {1} placeholders are filled
        ' from the arguments in order. For example, IsOverMaxLength passes the item name and then
        ' "14".
        comResult.result = Result.Error
        Dim errorDispMsg As String = LabeledEnumAttribute.GetLabel(errorCode)
        comResult.messageId = errorCode.ToString
        If astrValueArray.Length = 0 Then
            comResult.message = errorDispMsg.Replace(Validate.CRLF, Environment.NewLine)
        Else
            ' The ~CR replacement runs after formatting, so a "~CR" inside an argument value also
            ' becomes a line break.
            comResult.message = String.Format(errorDispMsg, astrValueArray).Replace(Validate.CRLF, Environment.NewLine)
        End If

    End Sub

    ''' <summary>
    ''' 指定された文字列のSha256ハッシュを文字列として返す
    ''' </summary>
    ''' <param name="hash">ハッシュ化する文字列</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetSha256Hash(ByVal hash As String) As String
        ' SHA-256 of the UTF-8 bytes yields 32 bytes. "x2" renders each byte as two lowercase hex
        ' digits, giving a 64-character string.
        Dim b() As Byte = Encoding.UTF8.GetBytes(hash)
        Dim sha256 As New SHA256Managed
        Dim md() As Byte = sha256.ComputeHash(b)
        sha256.Clear()

        Dim sb As New StringBuilder()
        For Each by In md
            sb.Append(by.ToString("x2"))
        Next

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' 現在のOSバージョン取得（Win8以降かどうか）
    ''' </summary>
    ''' <returns>Win8以降:True／Win7以前:False</returns>
    Public Shared Function IsAfterWindows8() As Boolean
        ' Only the Win32NT platform with version 6.2 or higher, or a major version above 6,
        ' returns True. For example, 6.1 gives False, and both 6.2 and 10.0 give True.
        Dim winVers = Environment.OSVersion
        If winVers.Platform = PlatformID.Win32NT Then
            Select Case winVers.Version.Major
                Case Is >= 6
                    If winVers.Version.Major = 6 Then
                        Select Case winVers.Version.Minor
                            ' A minor version below 2 does nothing here and falls through to
                            ' Return False.
                            Case Is < 2
                            Case Is >= 2
                                Return True
                        End Select
                    ElseIf winVers.Version.Major > 6 Then
                        Return True
                    End If
            End Select
        End If
        Return False
    End Function

End Class
