''' <summary>
''' Holds the assembly-wide constants used to exchange files and text with other processes. They
''' cover plain and encrypted file names, integer result codes, regex patterns that pull values out
''' of returned HTML, literal start and end tag strings for several XML files, and command-line
''' switches. Every member is a Friend Const, so its value is compiled into each caller inside the
''' assembly, and a change takes effect only when those callers are rebuilt. Tag constants come in
''' Start/End pairs, and the text between the two strings of a pair is that element's value.
''' </summary>
Friend Class ConstSend
    Friend Const GCstrTetsudukiID As String = "A" '手続ID
    Friend Const GCstrTetsudukiMei As String = "介護保険" '手続名称
    ''' <summary>
    ''' Despite the 申請日 label, the value is the two-character string "01", not a date; it stays a
    ''' String so the leading zero is kept.
    ''' </summary>
    Friend Const GCstrShinseiBi As String = "01" '申請日
    ''' <summary>
    ''' These are bare file names with no folder part, so the directory they resolve against is
    ''' decided wherever they are used.
    ''' </summary>
    Friend Const GCstrParameterFileName As String = "OfficeShinseiParam.txt"
    Friend Const GCstrS1CLClientResultFileName As String = "OfficeShinseiReturn.txt"

    ''' <summary>
    ''' The full name and the prefix are kept apart: "ShomeiToolReturn" is the leading part of
    ''' "ShomeiToolReturnEnc.enc", so a prefix match finds the full file as well as any other file
    ''' whose name starts the same way.
    ''' </summary>
    Friend Const GCstrS1CLClientResultShomeiToolFileName As String = "ShomeiToolReturnEnc.enc"
    Friend Const GCstrS1CLClientResultShomeiToolFileNamePrefix As String = "ShomeiToolReturn"
    ''' <summary>
    ''' The same pairing is used here: "DenshiSeikyuUketsukeReturn" carries no extension and is the
    ''' leading part of the encrypted name "DenshiSeikyuUketsukeReturnEnc.enc".
    ''' </summary>
    Friend Const GCstrS1CLClientResultSeikyuUketsukeEncFileName As String = "DenshiSeikyuUketsukeReturnEnc.enc"
    Friend Const GCstrS1CLClientResultSeikyuUketsukeFileName As String = "DenshiSeikyuUketsukeReturn"

    ''' <summary>
    ''' Each plain XML name has an encrypted twin formed by appending ".enc", for example
    ''' "Define.xml" and "Define.xml.enc"; keep a pair in step when renaming either one.
    ''' </summary>
    Friend Const GCXmlDefineXMLName As String = "Define.xml"
    Friend Const GCXmlDefineEncXMLName As String = "Define.xml.enc"
    Friend Const GCstrFileNameDummy As String = "Dummy.enc"
    Friend Const GCXmlTargetXMLName As String = "TargetList.xml"
    Friend Const GCXmlTargetEncXMLName As String = "TargetList.xml.enc"
    Friend Const GCXmlLoginInfoXMLName As String = "LoginInfo.xml"
    Friend Const GCXmlLoginInfoEncXMLName As String = "LoginInfo.xml.enc"
    ''' <summary>
    ''' The proxy pair does not follow that pattern: "ProxyInfo" has no ".xml" extension, and its
    ''' encrypted name is "ProxyInfo.enc" rather than "ProxyInfo.xml.enc"; GCstrExtensionXML holds
    ''' ".xml" separately.
    ''' </summary>
    Friend Const GCXmlProxyInfoXMLName As String = "ProxyInfo"
    Friend Const GCXmlProxyInfoEncXMLName As String = "ProxyInfo.enc"
    Friend Const GCstrKeyFileName As String = "Key.dat"
    Friend Const GCstrErrorFileName As String = "ErrorInfo.xml"

    ''' <summary>
    ''' These five are Integer values despite the GCstr prefix, so they compare with numeric
    ''' results, not strings. 4096 and 4097 are adjacent codes, CancelMin and CancelMax (33 and 45)
    ''' are the two ends of a range, and -1 lies outside both the range and the 4096 pair.
    ''' </summary>
    Friend Const GCstrS1CLClientReturnTotatsu As Integer = 4096
    Friend Const GCstrS1CLClientReturnTotatsuError As Integer = 4097
    Friend Const GCstrS1CLClientReturnCancelMin As Integer = 33
    Friend Const GCstrS1CLClientReturnCancelMax As Integer = 45
    Friend Const GCstrS1CLClientReturnSystemError As Integer = -1

    Friend Const GCstrResultIgnoranceCaption As String = "不明"

    '拡張子
    Friend Const GCstrExtensionXML As String = ".xml"

    '本番区分
    Friend Const GCstrHonbanKubun As String = "0"
    '構成管理情報管理番号
    Friend Const GCsConfManageInfoNo As String = "0001"
    '999:レセプトが存在しない時の連番
    Friend Const GCintSeikyuRengokaiHuyo As Integer = 999
    '手続バージョン
    Friend Const GCstrProcedureVersion01 As String = "S001"
    ''' <summary>
    ''' The procedure version is held in two parts, "S001" and "0001". The second part has the same
    ''' text as GCsConfManageInfoNo but is a separate constant, so changing one leaves the other
    ''' unchanged.
    ''' </summary>
    Friend Const GCstrProcedureVersion02 As String = "0001"
    Friend Const GCstrPageNo As String = "1"
    '連携種別
    Friend Const GCstrRenkeiShubetsu As String = "01"


    'TargetList.xmlのタグ。
    Friend Const GCstrTargetXmlTag01Start As String = "<添付ファイル一覧>"
    Friend Const GCstrTargetXmlTag01End As String = "</添付ファイル一覧>"

    ''' <summary>
    ''' The per-file tags stop after the element name, with no "&gt;". A text search for "&lt;ファイル"
    ''' therefore also finds a start tag that carries attributes after the name, and "&lt;/ファイル"
    ''' matches any closing tag that begins with that text.
    ''' </summary>
    Friend Const GCstrTargetXmlTag02Start As String = "<ファイル"
    Friend Const GCstrTargetXmlTag02End As String = "</ファイル"

    'LoginInfo.xmlのタグ。
    Friend Const GCstrLoginInfoUserId As String = "ユーザID"
    ''' <summary>
    ''' Unlike the Tag constants further down, these are bare element names with no angle brackets.
    ''' </summary>
    Friend Const GCstrLoginInfoPassword As String = "パスワード"
    Friend Const GCstrLoginInfoLastConnectTime As String = "ログイン後最終通信日時"

    ''' <summary>
    ''' These are also bare element names without brackets.
    ''' </summary>
    Friend Const GCstrErrorInfoResult As String = "処理結果"
    Friend Const GCstrErrorInfoMessageID As String = "エラーID"
    Friend Const GCstrErrorInfoMessage As String = "エラーメッセージ"

    '電子請求システムから返却されるHtml。
    Friend Const GCstrRegexHtmlBase64Key As String = "HTMLData"
    ''' <summary>
    ''' The lazy ".*?" stops at the first closing gamenHtml tag, so each match holds exactly one
    ''' block. Without RegexOptions.Singleline, "." does not match a line break, and a value split
    ''' over several lines is not matched. For example, "&lt;gamenHtml&gt;abc&lt;/gamenHtml&gt;"
    ''' yields group HTMLData = "abc". The group name is built from GCstrRegexHtmlBase64Key, so
    ''' renaming the key also renames the group.
    ''' </summary>
    Friend Const GCstrRegexHtmlBase64 As String = "<gamenHtml>(?<" + GCstrRegexHtmlBase64Key + ">.*?)</gamenHtml>"

    ''' <summary>
    ''' These keys are meant for GCstrRegexHtmlFormat, where each one becomes both the hidden field
    ''' name and the regex group name.
    ''' </summary>
    Friend Const GCstrRegexHtmlKeyTotatsuBango As String = "toutatsuBangou" '到達番号
    ''' <summary>
    ''' Each key is used twice in the formatted pattern, as the field name and as the case-sensitive
    ''' group name. A match therefore exposes the captured value under a group of the same name, for
    ''' example Groups("toutatsuBangou").
    ''' </summary>
    Friend Const GCstrRegexHtmlKeyTotatsuNichiji As String = "toutatsuNichiji" '到達日時
    Friend Const GCstrRegexHtmlKeyMessageID As String = "messageID"
    Friend Const GCstrRegexHtmlKeyMessageNaiyou As String = "messageNaiyou"

    ''' <summary>
    ''' String.Format replaces every {0} with the key. For "messageID" the pattern becomes &lt;input
    ''' type="hidden" name="messageID".*? value="(?&lt;messageID&gt;.*?)"&gt;, and against &lt;input
    ''' type="hidden" name="messageID" id="m" value="E01"&gt; the group messageID is "E01". The
    ''' doubled quotes are VB escapes for a single quote. The pattern expects a space before value
    ''' and "&gt;" directly after the value's closing quote. Any literal brace added here must be
    ''' doubled, or String.Format throws.
    ''' </summary>
    Friend Const GCstrRegexHtmlFormat As String = "<input type=""hidden"" name=""{0}"".*? value=""(?<{0}>.*?)"">"

    'LoginInfo.xmlのXMLタグ情報。
    Friend Const GCstrLoginInfoXmlTag01Start As String = "<ログイン情報>"
    Friend Const GCstrLoginInfoXmlTag01End As String = "</ログイン情報>"
    Friend Const GCstrLoginInfoXmlTag02Start As String = "<ユーザID>"
    Friend Const GCstrLoginInfoXmlTag02End As String = "</ユーザID>"
    Friend Const GCstrLoginInfoXmlTag03Start As String = "<パスワード>"
    Friend Const GCstrLoginInfoXmlTag03End As String = "</パスワード>"
    Friend Const GCstrLoginInfoXmlTag04Start As String = "<ユーザID編集不可フラグ>"
    Friend Const GCstrLoginInfoXmlTag04End As String = "</ユーザID編集不可フラグ>"


    'ProxyInfo.xmlのXMLタグ情報。
    Friend Const GCstrProxyInfoXmlTag01Start As String = "<Proxy認証情報>"
    Friend Const GCstrProxyInfoXmlTag01End As String = "</Proxy認証情報>"
    ''' <summary>
    ''' The proxy user ID and password tags have the same text as login Tag02 and Tag03. They are
    ''' separate constants, so either set can change without touching the other.
    ''' </summary>
    Friend Const GCstrProxyInfoXmlTag02Start As String = "<ユーザID>"
    Friend Const GCstrProxyInfoXmlTag02End As String = "</ユーザID>"
    Friend Const GCstrProxyInfoXmlTag03Start As String = "<パスワード>"
    Friend Const GCstrProxyInfoXmlTag03End As String = "</パスワード>"

    '構成管理情報XMLファイル（Define.xml）のXMLタグ情報。
    Friend Const GCstrDefineXmlTag01Start As String = "<構成管理情報>"
    Friend Const GCstrDefineXmlTag01End As String = "</構成管理情報>"
    Friend Const GCstrDefineXmlTag02Start As String = "<構成管理>"
    Friend Const GCstrDefineXmlTag02End As String = "</構成管理>"
    Friend Const GCstrDefineXmlTag03Start As String = "<管理情報>"
    Friend Const GCstrDefineXmlTag03End As String = "</管理情報>"
    Friend Const GCstrDefineXmlTag04Start As String = "<構成管理情報版番号>"
    Friend Const GCstrDefineXmlTag04End As String = "</構成管理情報版番号>"
    Friend Const GCstrDefineXmlTag05Start As String = "<受付行政機関ID>"
    Friend Const GCstrDefineXmlTag05End As String = "</受付行政機関ID>"
    Friend Const GCstrDefineXmlTag06Start As String = "<手続名称>"
    Friend Const GCstrDefineXmlTag06End As String = "</手続名称>"
    Friend Const GCstrDefineXmlTag07Start As String = "<初回受付番号>"
    Friend Const GCstrDefineXmlTag07End As String = "</初回受付番号>"
    Friend Const GCstrDefineXmlTag08Start As String = "<申請書属性情報>"
    Friend Const GCstrDefineXmlTag08End As String = "</申請書属性情報>"
    Friend Const GCstrDefineXmlTag09Start As String = "<申請書様式ID>"
    Friend Const GCstrDefineXmlTag09End As String = "</申請書様式ID>"
    Friend Const GCstrDefineXmlTag10Start As String = "<申請書様式名称>"
    Friend Const GCstrDefineXmlTag10End As String = "</申請書様式名称>"
    Friend Const GCstrDefineXmlTag11Start As String = "<添付書類属性情報>"
    Friend Const GCstrDefineXmlTag11End As String = "</添付書類属性情報>"
    ''' <summary>
    ''' This pair omits "&gt;", so as a search string it also matches start tags that carry
    ''' attributes after the name. Its number, 84, does not follow the order of the listing.
    ''' </summary>
    Friend Const GCstrDefineXmlTag84Start As String = "<様式識別子" '処理なし
    Friend Const GCstrDefineXmlTag84End As String = "</様式識別子" '処理なし
    Friend Const GCstrDefineXmlTag12Start As String = "<添付書類名称"
    Friend Const GCstrDefineXmlTag12End As String = "</添付書類名称"
    Friend Const GCstrDefineXmlTag13Start As String = "<添付書類参照情報"
    Friend Const GCstrDefineXmlTag13End As String = "</添付書類参照情報"
    Friend Const GCstrDefineXmlTag14Start As String = "<申請書>"
    Friend Const GCstrDefineXmlTag14End As String = "</申請書>"
    Friend Const GCstrDefineXmlTag15Start As String = "<申請書情報>"
    Friend Const GCstrDefineXmlTag15End As String = "</申請書情報>"
    Friend Const GCstrDefineXmlTag16Start As String = "<手続識別子>"
    Friend Const GCstrDefineXmlTag16End As String = "</手続識別子>"
    Friend Const GCstrDefineXmlTag17Start As String = "<手続バージョン>"
    Friend Const GCstrDefineXmlTag17End As String = "</手続バージョン>"
    Friend Const GCstrDefineXmlTag18Start As String = "<申請種別>"
    Friend Const GCstrDefineXmlTag18End As String = "</申請種別>"
    Friend Const GCstrDefineXmlTag19Start As String = "<ページ番号>"
    Friend Const GCstrDefineXmlTag19End As String = "</ページ番号>"
    Friend Const GCstrDefineXmlTag20Start As String = "<申請年号>"
    Friend Const GCstrDefineXmlTag20End As String = "</申請年号>"
    Friend Const GCstrDefineXmlTag21Start As String = "<申請年>"
    Friend Const GCstrDefineXmlTag21End As String = "</申請年>"
    Friend Const GCstrDefineXmlTag22Start As String = "<申請月>"
    Friend Const GCstrDefineXmlTag22End As String = "</申請月>"
    Friend Const GCstrDefineXmlTag23Start As String = "<申請日>"
    Friend Const GCstrDefineXmlTag23End As String = "</申請日>"
    Friend Const GCstrDefineXmlTag24Start As String = "<キー情報>"
    Friend Const GCstrDefineXmlTag24End As String = "</キー情報>"
    Friend Const GCstrDefineXmlTag25Start As String = "<請求先連合会>"
    Friend Const GCstrDefineXmlTag25End As String = "</請求先連合会>"
    Friend Const GCstrDefineXmlTag26Start As String = "<事業所番号>"
    Friend Const GCstrDefineXmlTag26End As String = "</事業所番号>"
    Friend Const GCstrDefineXmlTag27Start As String = "<請求年月>"
    Friend Const GCstrDefineXmlTag27End As String = "</請求年月>"
    Friend Const GCstrDefineXmlTag28Start As String = "<テスト請求有無>"
    Friend Const GCstrDefineXmlTag28End As String = "</テスト請求有無>"
    Friend Const GCstrDefineXmlTag29Start As String = "<請求区分>"
    Friend Const GCstrDefineXmlTag29End As String = "</請求区分>"
    Friend Const GCstrDefineXmlTag30Start As String = "<基準該当事業所有無>"
    Friend Const GCstrDefineXmlTag30End As String = "</基準該当事業所有無>"
    Friend Const GCstrDefineXmlTag31Start As String = "<代理請求有無>"
    Friend Const GCstrDefineXmlTag31End As String = "</代理請求有無>"
    Friend Const GCstrDefineXmlTag32Start As String = "<事業所マスタチェック>"
    Friend Const GCstrDefineXmlTag32End As String = "</事業所マスタチェック>"
    ''' <summary>
    ''' Tag33 has the same text as Tag26, "&lt;事業所番号&gt;". A plain text search for either tag finds
    ''' whichever occurrence comes first in the text.
    ''' </summary>
    Friend Const GCstrDefineXmlTag33Start As String = "<事業所番号>"
    Friend Const GCstrDefineXmlTag33End As String = "</事業所番号>"
    Friend Const GCstrDefineXmlTag34Start As String = "<事業所サービス提供年月>"
    Friend Const GCstrDefineXmlTag34End As String = "</事業所サービス提供年月>"
    Friend Const GCstrDefineXmlTag35Start As String = "<市町村マスタチェック>"
    Friend Const GCstrDefineXmlTag35End As String = "</市町村マスタチェック>"
    Friend Const GCstrDefineXmlTag36Start As String = "<市町村番号>"
    Friend Const GCstrDefineXmlTag36End As String = "</市町村番号>"
    Friend Const GCstrDefineXmlTag37Start As String = "<市町村サービス提供年月>"
    Friend Const GCstrDefineXmlTag37End As String = "</市町村サービス提供年月>"
    Friend Const GCstrDefineXmlTag38Start As String = "<本人性確認エラー情報>"
    Friend Const GCstrDefineXmlTag38End As String = "</本人性確認エラー情報>"
    Friend Const GCstrDefineXmlTag39Start As String = "<エラーコード>"
    Friend Const GCstrDefineXmlTag39End As String = "</エラーコード>"
    Friend Const GCstrDefineXmlTag40Start As String = "<エラーメッセージ>"
    Friend Const GCstrDefineXmlTag40End As String = "</エラーメッセージ>"
    Friend Const GCstrDefineXmlTag42Start As String = "<申請者情報>"
    Friend Const GCstrDefineXmlTag42End As String = "</申請者情報>"
    Friend Const GCstrDefineXmlTag43Start As String = "<申請者住所都道府県名>"
    Friend Const GCstrDefineXmlTag43End As String = "</申請者住所都道府県名>"
    Friend Const GCstrDefineXmlTag44Start As String = "<申請者住所>"
    Friend Const GCstrDefineXmlTag44End As String = "</申請者住所>"
    Friend Const GCstrDefineXmlTag45Start As String = "<申請者法人名>"
    Friend Const GCstrDefineXmlTag45End As String = "</申請者法人名>"
    Friend Const GCstrDefineXmlTag46Start As String = "<申請者役職名>"
    Friend Const GCstrDefineXmlTag46End As String = "</申請者役職名>"
    Friend Const GCstrDefineXmlTag47Start As String = "<申請者名>"
    Friend Const GCstrDefineXmlTag47End As String = "</申請者名>"
    Friend Const GCstrDefineXmlTag48Start As String = "<申請者電話番号>"
    Friend Const GCstrDefineXmlTag48End As String = "</申請者電話番号>"
    Friend Const GCstrDefineXmlTag49Start As String = "<連絡先情報>"
    Friend Const GCstrDefineXmlTag49End As String = "</連絡先情報>"
    Friend Const GCstrDefineXmlTag50Start As String = "<連絡先法人名>"
    Friend Const GCstrDefineXmlTag50End As String = "</連絡先法人名>"
    Friend Const GCstrDefineXmlTag51Start As String = "<連絡先役職名>"
    Friend Const GCstrDefineXmlTag51End As String = "</連絡先役職名>"
    Friend Const GCstrDefineXmlTag52Start As String = "<連絡先氏名>"
    Friend Const GCstrDefineXmlTag52End As String = "</連絡先氏名>"
    Friend Const GCstrDefineXmlTag53Start As String = "<連絡先電話番号>"
    Friend Const GCstrDefineXmlTag53End As String = "</連絡先電話番号>"
    Friend Const GCstrDefineXmlTag54Start As String = "<連絡先FAX番号>"
    Friend Const GCstrDefineXmlTag54End As String = "</連絡先FAX番号>"
    Friend Const GCstrDefineXmlTag55Start As String = "<連絡先メールアドレス>"
    Friend Const GCstrDefineXmlTag55End As String = "</連絡先メールアドレス>"
    Friend Const GCstrDefineXmlTag56Start As String = "<手続固有情報>"
    Friend Const GCstrDefineXmlTag56End As String = "</手続固有情報>"

    Friend Const GCstrDefineXmlTag57Start As String = "<本人性確認>"
    Friend Const GCstrDefineXmlTag57End As String = "</本人性確認>"
    Friend Const GCstrDefineXmlTag58Start As String = "<確認用代表者姓名>"
    Friend Const GCstrDefineXmlTag58End As String = "</確認用代表者姓名>"
    Friend Const GCstrDefineXmlTag59Start As String = "<確認用代表者資格>"
    Friend Const GCstrDefineXmlTag59End As String = "</確認用代表者資格>"
    Friend Const GCstrDefineXmlTag60Start As String = "<確認用商号組織名>"
    Friend Const GCstrDefineXmlTag60End As String = "</確認用商号組織名>"
    Friend Const GCstrDefineXmlTag61Start As String = "<確認用法人所在地>"
    Friend Const GCstrDefineXmlTag61End As String = "</確認用法人所在地>"
    Friend Const GCstrDefineXmlTag62Start As String = "<確認用国名>"
    Friend Const GCstrDefineXmlTag62End As String = "</確認用国名>"
    Friend Const GCstrDefineXmlTag63Start As String = "<確認用組織名>"
    Friend Const GCstrDefineXmlTag63End As String = "</確認用組織名>"
    Friend Const GCstrDefineXmlTag64Start As String = "<確認用組織ユニット名>"
    Friend Const GCstrDefineXmlTag64End As String = "</確認用組織ユニット名>"
    Friend Const GCstrDefineXmlTag65Start As String = "<確認用一般名>"
    Friend Const GCstrDefineXmlTag65End As String = "</確認用一般名>"
    Friend Const GCstrDefineXmlTag66Start As String = "<確認用都道府県名>"
    Friend Const GCstrDefineXmlTag66End As String = "</確認用都道府県名>"
    Friend Const GCstrDefineXmlTag67Start As String = "<確認用地方公共団体名>"
    Friend Const GCstrDefineXmlTag67End As String = "</確認用地方公共団体名>"
    Friend Const GCstrDefineXmlTag68Start As String = "<確認用所属部門名>"
    Friend Const GCstrDefineXmlTag68End As String = "</確認用所属部門名>"
    Friend Const GCstrDefineXmlTag69Start As String = "<確認用役職名等>"
    Friend Const GCstrDefineXmlTag69End As String = "</確認用役職名等>"
    Friend Const GCstrDefineXmlTag70Start As String = "<添付書類名>"
    Friend Const GCstrDefineXmlTag70End As String = "</添付書類名>"
    ''' <summary>
    ''' Tag71 "&lt;添付書類名" differs from Tag70 only by the missing "&gt;". Because it is a prefix, a
    ''' search for Tag71 finds every Tag70 element and also the "&lt;添付書類名称" start tag of Tag12.
    ''' Tag87 and Tag88 below repeat these same two strings.
    ''' </summary>
    Friend Const GCstrDefineXmlTag71Start As String = "<添付書類名"
    Friend Const GCstrDefineXmlTag71End As String = "</添付書類名"
    Friend Const GCstrDefineXmlTag72Start As String = "<署名情報>"
    Friend Const GCstrDefineXmlTag72End As String = "</署名情報>"
    Friend Const GCstrDefineXmlTag73Start As String = "<署名方式>"
    Friend Const GCstrDefineXmlTag73End As String = "</署名方式>"
    Friend Const GCstrDefineXmlTag74Start As String = "<署名値>"
    Friend Const GCstrDefineXmlTag74End As String = "</署名値>"
    Friend Const GCstrDefineXmlTag75Start As String = "<手続ID>"
    Friend Const GCstrDefineXmlTag75End As String = "</手続ID>"
    ''' <summary>
    ''' The same complete/prefix pairing is used here: Tag85 ends with "&gt;" and Tag86 does not.
    ''' </summary>
    Friend Const GCstrDefineXmlTag85Start As String = "<添付データ種別コード>"
    Friend Const GCstrDefineXmlTag85End As String = "</添付データ種別コード>"
    Friend Const GCstrDefineXmlTag86Start As String = "<添付データ種別コード"
    Friend Const GCstrDefineXmlTag86End As String = "</添付データ種別コード"
    Friend Const GCstrDefineXmlTag87Start As String = "<添付書類名>"
    Friend Const GCstrDefineXmlTag87End As String = "</添付書類名>"
    Friend Const GCstrDefineXmlTag88Start As String = "<添付書類名"
    Friend Const GCstrDefineXmlTag88End As String = "</添付書類名"
    ''' <summary>
    ''' Tag76 and Tag77 repeat the complete/prefix pairing for 添付ファイル名.
    ''' </summary>
    Friend Const GCstrDefineXmlTag76Start As String = "<添付ファイル名>"
    Friend Const GCstrDefineXmlTag76End As String = "</添付ファイル名>"
    Friend Const GCstrDefineXmlTag77Start As String = "<添付ファイル名"
    Friend Const GCstrDefineXmlTag77End As String = "</添付ファイル名"
    Friend Const GCstrDefineXmlTag78Start As String = "<作成区分>"
    Friend Const GCstrDefineXmlTag78End As String = "</作成区分>"
    Friend Const GCstrDefineXmlTag79Start As String = "<件数情報>"
    Friend Const GCstrDefineXmlTag79End As String = "</件数情報>"
    ''' <summary>
    ''' This tag has no "&gt;", so it matches start tags that carry attributes or further characters
    ''' after 請求書類名.
    ''' </summary>
    Friend Const GCstrDefineXmlTag80Start As String = "<請求書類名"
    Friend Const GCstrDefineXmlTag80End As String = "</請求書類名"
    ''' <summary>
    ''' "&lt;件数" is a prefix of "&lt;件数情報&gt;" (Tag79), so a search for Tag82Start also finds the
    ''' 件数情報 start tag. In the same way, "&lt;/件数" matches "&lt;/件数情報&gt;".
    ''' </summary>
    Friend Const GCstrDefineXmlTag82Start As String = "<件数"
    Friend Const GCstrDefineXmlTag82End As String = "</件数"

    Friend Const GCstrDefineXmlTag83Start As String = "<クライアントバージョン>"
    Friend Const GCstrDefineXmlTag83End As String = "</クライアントバージョン>"

    Friend Const GCstrDefineXmlTag89Start As String = "<統合インストーラバージョン>"
    Friend Const GCstrDefineXmlTag89End As String = "</統合インストーラバージョン>"

    '返却される処理結果XML。
    Friend Const GCstrParameterXmlTag01Start As String = "<暗号化OFFICE申請ファイル名>"
    ''' <summary>
    ''' Every parameter tag ends with "&gt;", so each Start/End pair brackets only the element of
    ''' exactly that name. Tag08 and Tag09 have the same text as Define Tag16 and Tag17.
    ''' </summary>
    Friend Const GCstrParameterXmlTag01End As String = "</暗号化OFFICE申請ファイル名>"
    Friend Const GCstrParameterXmlTag02Start As String = "<暗号化XMLファイル名>"
    Friend Const GCstrParameterXmlTag02End As String = "</暗号化XMLファイル名>"
    Friend Const GCstrParameterXmlTag03Start As String = "<暗号化共通鍵ファイル名>"
    Friend Const GCstrParameterXmlTag03End As String = "</暗号化共通鍵ファイル名>"
    Friend Const GCstrParameterXmlTag04Start As String = "<暗号化添付ファイル一覧ファイル名>"
    Friend Const GCstrParameterXmlTag04End As String = "</暗号化添付ファイル一覧ファイル名>"
    Friend Const GCstrParameterXmlTag05Start As String = "<暗号化委任状登録証ファイル名>"
    Friend Const GCstrParameterXmlTag05End As String = "</暗号化委任状登録証ファイル名>"
    Friend Const GCstrParameterXmlTag06Start As String = "<到達番号>"
    Friend Const GCstrParameterXmlTag06End As String = "</到達番号>"
    Friend Const GCstrParameterXmlTag07Start As String = "<団体コード>"
    Friend Const GCstrParameterXmlTag07End As String = "</団体コード>"
    Friend Const GCstrParameterXmlTag08Start As String = "<手続識別子>"
    Friend Const GCstrParameterXmlTag08End As String = "</手続識別子>"
    Friend Const GCstrParameterXmlTag09Start As String = "<手続バージョン>"
    Friend Const GCstrParameterXmlTag09End As String = "</手続バージョン>"
    Friend Const GCstrParameterXmlTag10Start As String = "<OFFICE様式バージョン>"
    Friend Const GCstrParameterXmlTag10End As String = "</OFFICE様式バージョン>"
    Friend Const GCstrParameterXmlTag11Start As String = "<連携種別>"
    Friend Const GCstrParameterXmlTag11End As String = "</連携種別>"
    Friend Const GCstrParameterXmlTag12Start As String = "<処理結果出力先ファイル名>"
    Friend Const GCstrParameterXmlTag12End As String = "</処理結果出力先ファイル名>"
    Friend Const GCstrParameterXmlTag13Start As String = "<起動パラメタ>"
    Friend Const GCstrParameterXmlTag13End As String = "</起動パラメタ>"

    Friend Const GCstrParameterXmlTag14Start As String = "<暗号化ログイン情報ファイル名>"
    Friend Const GCstrParameterXmlTag14End As String = "</暗号化ログイン情報ファイル名>"

    Friend Const GCstrParameterXmlTag15Start As String = "<暗号化署名ツール処理結果出力先ファイル名>"
    Friend Const GCstrParameterXmlTag15End As String = "</暗号化署名ツール処理結果出力先ファイル名>"

    Friend Const GCstrParameterXmlTag16Start As String = "<暗号化電子請求受付システム処理結果出力先ファイル名>"
    Friend Const GCstrParameterXmlTag16End As String = "</暗号化電子請求受付システム処理結果出力先ファイル名>"

    Friend Const GCstrParameterXmlTag17Start As String = "<暗号化Proxy認証情報ファイル名>"
    Friend Const GCstrParameterXmlTag17End As String = "</暗号化Proxy認証情報ファイル名>"

    Friend Const GCstrParameterXmlTag18Start As String = "<サーバURL>"
    Friend Const GCstrParameterXmlTag18End As String = "</サーバURL>"

    Friend Const GCstrParameterXmlTag19Start As String = "<エラー情報出力先ファイル名>"
    Friend Const GCstrParameterXmlTag19End As String = "</エラー情報出力先ファイル名>"

    ''' <summary>
    ''' The leading space lets the option be appended straight after a path or another argument. The
    ''' /i variant already contains " /s", so use one constant or the other, not both.
    ''' </summary>
    Friend Const GCstrOptionSilentMode As String = " /s"
    Friend Const GCstrOptionSilentModeIgnoreWarning As String = " /s /i"
End Class
