Imports System.IO

''' <summary>
''' ファイル・フォルダのパス定数。すべてユーザのアプリケーションデータフォルダにあるライブラリのフォルダの下に置く。
''' {0}等はString.Formatで埋める。
''' </summary>
Friend Class ConstPath

    ''' <summary>
    ''' ライブラリのデータフォルダ(無ければ作成する)
    ''' </summary>
    Friend Shared ReadOnly GCstrDataFolder As String = Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TorneLix", "DensoSeikyuAPILibrary")).FullName

    ''' <summary>
    ''' 設定情報フォルダ(請求情報定義ファイル、ネットワーク情報)
    ''' </summary>
    Friend Shared ReadOnly GCstrSettingDataFolder As String = Path.Combine(GCstrDataFolder, "Setting")
    ''' <summary>
    ''' Only the bare name is kept here; the full path below adds the Setting folder, which, unlike
    ''' GCstrDataFolder, nothing in this class creates.
    ''' </summary>
    Friend Const GCstrNetworkInfoFileName As String = "NetworkInfo.xml"
    ''' <summary>
    ''' Shared fields initialize in declaration order, so this line must stay below
    ''' GCstrSettingDataFolder; placed above it, Path.Combine would receive Nothing and throw
    ''' ArgumentNullException.
    ''' </summary>
    Friend Shared ReadOnly GCstrNetworkInfoFile As String = Path.Combine(GCstrSettingDataFolder, GCstrNetworkInfoFileName)

    ''' <summary>
    ''' マニュアルフォルダ
    ''' </summary>
    Friend Shared ReadOnly GCstrManualFolder As String = Path.Combine(GCstrDataFolder, "Manual")

    ''' <summary>
    ''' お知らせフォルダ。お知らせ情報、お知らせ取得情報({0}=ユーザID)
    ''' </summary>
    Friend Shared ReadOnly GCstrOshiraseFolder As String = Path.Combine(GCstrDataFolder, "Oshirase")
    ''' <summary>
    ''' The path is still a format string after Path.Combine: String.Format(GCstrOshiraseFile,
    ''' "u01") gives ...\Oshirase\OshiraseJoho_u01.xml, so each user ID gets its own file.
    ''' </summary>
    Friend Const GCstrOshiraseFileName As String = "OshiraseJoho_{0}.xml"
    Friend Shared ReadOnly GCstrOshiraseFile As String = Path.Combine(GCstrOshiraseFolder, GCstrOshiraseFileName)
    ''' <summary>
    ''' It uses the same {0} user ID pattern as the notice file, so both per-user files sit side by
    ''' side in the Oshirase folder.
    ''' </summary>
    Friend Const GCstrOshiraseInfoFileName As String = "OshiraseShutokuJoho_{0}.xml"
    Friend Shared ReadOnly GCstrOshiraseInfoFile As String = Path.Combine(GCstrOshiraseFolder, GCstrOshiraseInfoFileName)

    ''' <summary>
    ''' お知らせ添付ファイル({0}=お知らせ番号, {1}=更新日時, {2}=添付ファイル番号, {3}=ファイル名)
    ''' </summary>
    Friend Shared ReadOnly GCstrOshiraseTenpuFileRootFolder As String = Path.Combine(GCstrDataFolder, "OshiraseTenpu", "{0}")
    ''' <summary>
    ''' Braces pass through Path.Combine untouched, giving OshiraseTenpu\{0}\{1}\{2}\{3}. One
    ''' String.Format with four arguments fills it, while formatting the root with only {0} gives
    ''' the folder that holds every attachment of one notice.
    ''' </summary>
    Friend Shared ReadOnly GCstrOshiraseTenpuFile As String = Path.Combine(GCstrOshiraseTenpuFileRootFolder, "{1}", "{2}", "{3}")

    ''' <summary>
    ''' 代理操作用の情報ファイル(サイレントモード中のみ存在する)
    ''' </summary>
    Friend Shared ReadOnly GCstrInnerProxyInfoFile As String = Path.Combine(GCstrDataFolder, "ProxyInfo.xml")

    ''' <summary>
    ''' 送信クライアントとの受け渡しファイルのフォルダ
    ''' </summary>
    Friend Shared ReadOnly GCstrS1CLClientFolder As String = Path.Combine(GCstrDataFolder, "S1CLClient")

    ''' <summary>
    ''' エラーログ(出力できない場合はデスクトップのGCstrLogFileName)
    ''' </summary>
    Friend Const GCstrLogFileName As String = "DensoSeikyuAPILibrary_ErrorLog.txt"
    ''' <summary>
    ''' The log sits directly in the data folder, which the first field has already created.
    ''' </summary>
    Friend Shared ReadOnly GCstrLogFile As String = Path.Combine(GCstrDataFolder, GCstrLogFileName)

End Class
