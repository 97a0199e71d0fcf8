/*
 * Runs one complete electronic application as a command-line client. It reads settings and startup
 * arguments, chooses a server URL and proxy, and asks the server for procedure information. It
 * then authenticates the user by ID login or inquiry number, builds and optionally signs the
 * application XML, sends it with its attachments, confirms the send and writes the result files.
 * Main does every step in a fixed order and carries the session ID, cookies and proxy forward,
 * taking newer values from each request or form that returns them. Each failure writes an
 * error-info file with its own exit code, shows a message unless silent mode is on, usually ends
 * the server session through FinishProcess, and returns that code. A finally block deletes the
 * collected temporary files and writes the encrypted tool result file.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.Windows.Forms;
using System.Reflection;
using System.Net;
using System.Xml;
using System.IO;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// Static class whose two mode flags are set from the parsed arguments and then read by the
    /// message helpers, so any message shown before the arguments are checked behaves as if neither
    /// mode were on.
    /// </summary>
    internal static class S1CLOCMainCtrl
    {
        /// <summary>
        /// クラス名
        /// </summary>
        private static String className_ = typeof(S1CLOCMainCtrl).Name;

        /// <summary>
        /// サイレントモード
        /// </summary>
        internal static Boolean IsSilentMode = false;

        /// <summary>
        /// 警告無視モード
        /// </summary>
        internal static Boolean IsIgnoreMode = false;

        /// <summary>
        /// 申請データ一時ファイル名
        /// </summary>
        const String TMP_APPLICATION_DOCUMENT_FILE = "ApplicationDocument.xml";

        /// <summary>
        /// HTMLデータ一時ファイル名
        /// </summary>
        const String TMP_HTML_FILE = "SendConfirmResponse.html";

        /// <summary>
        /// 認証方式 なし
        /// </summary>
        const Char AUTH_MODE_NONE = '0';
        /// <summary>
        /// 認証方式 ID
        /// </summary>
        const Char AUTH_MODE_ID = '1';
        /// <summary>
        /// 認証方式 暗証番号
        /// </summary>
        const Char AUTH_MODE_NUMBER = '2';

        /// <summary>
        /// プロキシ認証キー
        /// </summary>
        const string KEY_PROXY_AUTH = "proxyAuth";

        /// <summary>
        /// moduleVersionInfoキー
        /// </summary>
        const string KEY_MODULE_VERSIONINFO = "moduleVersionInfo";

        /// <summary>
        /// logFileDeleteキー
        /// </summary>
        const string KEY_LOG_DELETE = "logFileDelete";

        /// <summary>
        /// 電子申請アプリケーションメイン処理
        /// </summary>
        /// <param name="args">コマンドライン引数群</param>
        /// <returns>戻り値</returns>
        [STAThread]
        static int Main(string[] args)
        {
            // 適切なデフォルトビジュアルスタイルを設定する(Windows XP以降)
            Application.EnableVisualStyles();

            // Used as the caller tag in every log line Main writes.
            String methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;

            // 終了時に後始末をすすめるかどうか
            Boolean proceed_end_process = false;
            // Stays null until clparam supplies it; the finally block passes it to
            // writeToolResultFile, which writes nothing while it is null, so a run that fails
            // before the login file is read leaves no tool result file.
            S1CLOASecretKey secret_key = null;
            // Both result paths stay empty unless clparam provides them, and the writers return at
            // once on an empty path.
            String tool_result_path = "";
            String receive_result_path = "";
            // Filled by the ID login branch, also from a login dialog that failed after
            // connecting, and written by the finally block into the tool result file.
            String user_id = "";
            String password = "";
            // Set only after the ID login ends with OK; it decides whether the tool result file
            // gets a last-communication timestamp.
            Boolean login_success = false;

            // アプリケーション設定
            S1CLCMSettings settings = null;

            //-- 起動パラメタ解析
            S1CLOCParam clparam = null;

            // Shared by all branches so the outer catch can reuse whatever code and message were
            // last set.
            String errorCode = null;
            String errorMessage = null;
            // Sub-folder name appended to the log path and the temp path; an invalid name is
            // blanked here, and the run is refused later with S1CLM0901E, after the arguments have
            // given the error-info file path.
            String app_folder = null;
            bool exist_app_folder_invalid = false;

            // May be switched off again after URL selection when the system proxy setting sends
            // the chosen server a direct connection.
            Boolean useProxyAuth; // プロキシ使用するか？

            //-- 一時ファイルリスト
            ArrayList tmpFileList;

            //-- 接続情報
            string selected_url;
            // Starts empty and takes the ID returned by the procedure-info request; a login or
            // inquiry form that reports a different non-empty ID replaces it, and FinishProcess
            // sends whatever value it holds at that moment.
            string in_SessionID;
            // A null proxy means every request connects directly.
            WebProxy proxy;
            // Replaced by each request or form that returns a non-null collection, so later
            // requests carry the newest cookies.
            CookieCollection cookie;
            string ulc_user_id;

            // アプリケーション設定
            try
            {
                // The folder name comes from the generated application settings, not from the
                // S1CLCMSettings file that is built from it.
                app_folder = Properties.Settings.Default.AppNameFolder;
                // checkPathName returns false when any element of the path contains a character
                // that is not allowed in a file name.
                if (checkPathName(app_folder) == false)
                {
                    exist_app_folder_invalid = true;
                    app_folder = "";
                }
                // If this constructor throws, the catch at the end of this block turns logging
                // off, and settings stays null for the reads below, each of which has its own
                // catch.
                settings = new S1CLCMSettings(Application.ProductName, app_folder);

                string log_path = null;
                try
                {
                    // Reading the key can throw; the empty catch leaves log_path null so the
                    // default below is used.
                    log_path = settings[S1CLCMSettings.KEY_LOG_FILE];
                }
                catch (System.Exception)
                {
                }
                // For product P and folder F the default is <ApplicationData>\P\F\P_log.txt, and
                // <ApplicationData>\P\P_log.txt when the folder is empty.
                if (string.IsNullOrEmpty(log_path))
                {
                    try
                    {
                        log_path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Application.ProductName);
                        if (!string.IsNullOrEmpty(app_folder))
                        {
                            log_path = Path.Combine(log_path, app_folder);
                        }
                        log_path = Path.Combine(log_path, Application.ProductName + "_log.txt");
                    }
                    catch (System.Exception)
                    {
                        // A failure while building the default leaves the log path null, and that
                        // null is handed to S1CLCMLog as is.
                        log_path = null;
                    }
                }
                S1CLCMLog.Path = log_path;
                // Stays 0 when the key is missing or not a number, so the switch then picks TRACE.
                int level_num = 0;
                try
                {
                    level_num = int.Parse(settings[S1CLCMSettings.KEY_LOG_LEVEL]);
                }
                catch (System.Exception)
                {
                }
                // 1 selects ERROR, 2 WARNING and 3 INFO; 0, 4 and every other value select TRACE.
                switch (level_num)
                {
                    case 0:
                        S1CLCMLog.Level = S1CLCMLog.LOG_LEVEL.TRACE;
                        break;
                    case 1:
                        S1CLCMLog.Level = S1CLCMLog.LOG_LEVEL.ERROR;
                        break;
                    case 2:
                        S1CLCMLog.Level = S1CLCMLog.LOG_LEVEL.WARNING;
                        break;
                    case 3:
                        S1CLCMLog.Level = S1CLCMLog.LOG_LEVEL.INFO;
                        break;
                    case 4:
                        S1CLCMLog.Level = S1CLCMLog.LOG_LEVEL.TRACE;
                        break;
                    default:
                        S1CLCMLog.Level = S1CLCMLog.LOG_LEVEL.TRACE;
                        break;
                }
            }
            catch (System.Exception)
            {
                // Any failure of the whole settings block, including constructing settings, turns
                // logging off for the rest of the run.
                S1CLCMLog.Level = S1CLCMLog.LOG_LEVEL.NONE;
            }

            // The dashed line marks where this run starts in a log file that collects several
            // runs.
            S1CLCMLog.trace(className_, methodName, 0, "-----------------------------------------------------------------------------------------------");
            S1CLCMLog.trace(className_, methodName, 0, "ENTER");

            // module_version_info
            try
            {
                // A missing key or a null settings object throws here; the catch only logs that
                // the key is absent, and startup goes on.
                if (settings[KEY_MODULE_VERSIONINFO].Equals("1"))
                {
                    traceModuleVersionInfo();
                }
            }
            catch (System.Exception)
            {
                S1CLCMLog.trace(className_, methodName, 0, string.Format("{0} is not exist in app.conf.", KEY_MODULE_VERSIONINFO));
            }

            // プロキシデフォルト設定
            useProxyAuth = false;
            try
            {
                // Example: "1" turns authentication on, "0" or "2" leave it off, and an empty or
                // missing value throws and is turned off in the catch.
                if (int.Parse(settings[KEY_PROXY_AUTH]) == 1)
                {
                    S1CLCMLog.trace(className_, methodName, 0, "Proxy認証必要");
                    useProxyAuth = true;
                }
                else
                {
                    S1CLCMLog.trace(className_, methodName, 0, "Proxy認証不要");
                    useProxyAuth = false;
                }
            }
            catch (Exception e)
            {
                S1CLCMLog.trace(className_, methodName, 0, "Proxy認証不要(エラー発生)");
                S1CLCMLog.trace(className_, methodName, 0, e.Message);
                S1CLCMLog.trace(className_, methodName, 0, e.ToString());
                useProxyAuth = false;
            }

            // テンポラリファイルリスト
            tmpFileList = null;
            // 選択された受付サーバURL
            selected_url = "";
            // セッションID
            in_SessionID = "";
            // These are reset before the outer try so that its catch and any FinishProcess call
            // see defined values even after an early failure.
            proxy = null;
            cookie = null;
            // ログイン画面から取得したユーザID
            ulc_user_id = "";

            // Any exception not handled by an inner catch lands in the catch at the end and
            // returns -1; the finally runs for every return inside this block, early ones
            // included.
            try
            {
                // The settings indexer returns message texts by code; each lookup is cast to
                // string for the error-info file and the dialogs.
                Properties.Settings setting = Properties.Settings.Default;
                // Created before any step adds to it, since the finally block walks this list.
                tmpFileList = new ArrayList();

                //-- インストール時起動時
                if (setting.install != 0)
                {
                    // A nonzero install flag makes this launch only clear the flag, save the
                    // settings and exit with 0, without parsing arguments or contacting a server.
                    S1CLCMLog.trace(className_, methodName, 0, "設定 インストール 変更");
                    setting.install = 0;
                    setting.Save();
                    S1CLCMLog.trace(className_, methodName, 0, "EXIT");
                    return 0;
                }

                S1CLCMLog.trace(className_, methodName, 0, "起動パラメタ解析");

                // The temp folder is TEMP\ProductName, plus app_folder when it is set; if TEMP is
                // not defined Path.Combine throws, and the outer catch returns -1 with no
                // error-info file because clparam is still null.
                string tmp_folder = Environment.GetEnvironmentVariable("TEMP");
                tmp_folder = Path.Combine(tmp_folder, Application.ProductName);
                if (!string.IsNullOrEmpty(app_folder))
                {
                    tmp_folder = Path.Combine(tmp_folder, app_folder);
                }
                if (!Directory.Exists(tmp_folder))
                {
                    Directory.CreateDirectory(tmp_folder);
                }

                #region 起動引数解析
                try
                {
                    // The parser gets the decryption flag and the temp folder; it is built before
                    // the nested try, so a constructor failure goes to the handlers further down.
                    clparam = new S1CLOCParam(Properties.Settings.Default.Decrypt_Necessary, tmp_folder);

                    try
                    {
                        // 起動パラメタの確認
                        String ret_path = null;
                        // The returned path is added to the temp list, so the finally block
                        // deletes it.
                        ret_path = clparam.checkCommandLineParam(args);
                        // The modes are copied at once so later messages follow them; both catches
                        // copy them again because the parser may have set them before it failed.
                        IsSilentMode = clparam.IsParamSilentMode;
                        IsIgnoreMode = clparam.IsIgnoreMode;
                        tmpFileList.Add(ret_path);
                    }
                    catch (S1CLOCException e)
                    {
                        // パラメタチェック失敗
                        IsSilentMode = clparam.IsParamSilentMode;
                        IsIgnoreMode = clparam.IsIgnoreMode;
                        // Both check failures return 5 and, unlike the later failures, write no
                        // error-info file.
                        S1CLCMLog.error(className_, methodName, 1, e.Code, e.Message);
                        // The message shown comes from setting S1CLM0024I; the exception's own
                        // code goes only to the log.
                        errorCode = "S1CLM0024I";
                        errorMessage = (string)setting[errorCode];
                        DispErrorMsg("", errorCode, errorMessage);
                        return 5;
                    }
                    catch (System.Exception e)
                    {
                        // パラメタチェック失敗
                        IsSilentMode = clparam.IsParamSilentMode;
                        IsIgnoreMode = clparam.IsIgnoreMode;
                        errorCode = "S1CLM0014E";
                        errorMessage = (string)setting[errorCode];
                        S1CLCMLog.error(className_, methodName, 2, errorCode, e.ToString());
                        DispErrorMsg("", errorCode, errorMessage);
                        return 5;
                    }

                    // 起動パラメタ解析
                    try
                    {
                        // Runs after the check step; its failures return 3 and write the
                        // error-info file, whose path the parser now provides.
                        clparam.analyzeParam();
                    }
                    catch (S1CLOCException e)
                    {
                        // パラメタ解析失敗
                        S1CLCMLog.error(className_, methodName, 3, e.Code, e.StackTrace);

                        // Exit code 3 is written with the exception's own code and message, and
                        // the same pair is shown.
                        writeErrorInfoFile(clparam.ErrorInfoFile, 3, e.Code, e.Message);

                        DispErrorMsg("", e.Code, e.Message);
                        return 3;
                    }
                    catch (System.Exception e)
                    {
                        // パラメタ解析失敗
                        errorCode = "S1CLM0020E";
                        errorMessage = (string)setting[errorCode];
                        S1CLCMLog.error(className_, methodName, 4, errorCode, errorMessage);
                        S1CLCMLog.error(className_, methodName, 4, errorCode, e.ToString());
                        writeErrorInfoFile(clparam.ErrorInfoFile, 3, errorCode, errorMessage);
                        DispErrorMsg("", errorCode, errorMessage);
                        return 3;
                    }

                    // Files the parser created are added so the finally block deletes them.
                    tmpFileList.AddRange(clparam.TempFileList);
                }
                catch (S1CLOCException e)
                {
                    // パラメタチェック失敗
                    S1CLCMLog.error(className_, methodName, 5, e.Code, e.ToString());

                    writeErrorInfoFile(clparam.ErrorInfoFile, 3, e.Code, e.Message);

                    DispErrorMsg("", e.Code, e.Message);
                    return 3;
                }
                catch (System.Exception e)
                {
                    // パラメタチェック失敗
                    errorCode = "S1CLM0020E";
                    errorMessage = (string)setting[errorCode];
                    S1CLCMLog.error(className_, methodName, 6, errorCode, errorMessage);
                    S1CLCMLog.error(className_, methodName, 6, errorCode, e.ToString());
                    writeErrorInfoFile(clparam.ErrorInfoFile, 3, errorCode, errorMessage);
                    DispErrorMsg("", errorCode, errorMessage);
                    return 3;
                }
                #endregion

                // The invalid folder from startup is reported only here, after argument parsing,
                // so the failure can be written to the error-info file before returning -1.
                if (exist_app_folder_invalid)
                {
                    errorCode = "S1CLM0901E";
                    errorMessage = (string)setting[errorCode];
                    S1CLCMLog.error(className_, methodName, 7, errorCode, errorMessage);

                    writeErrorInfoFile(clparam.ErrorInfoFile, -1, errorCode, errorMessage);
                    DispErrorMsg("", errorCode, errorMessage);
                    return -1;
                }

                // A non-null static exception means S1CLCMSettings failed while reading its
                // settings; its details are logged, and the user sees only the generic S1CLM0992E
                // text.
                if (S1CLCMSettings.S1CLCMSettingsException != null)
                {
                    errorCode = "S1CLM0992E";
                    errorMessage = (string)setting[errorCode];
                    S1CLCMLog.error(className_, methodName, 8, errorCode, S1CLCMSettings.S1CLCMSettingsException.ToString());

                    writeErrorInfoFile(clparam.ErrorInfoFile, -1, errorCode, errorMessage);
                    DispErrorMsg("", errorCode, errorMessage);
                    return -1;
                }

                // ログイン情報ファイル
                S1CLOCLoginParamFile loginParamFile = null;
                try
                {
                    // Kept in the outer variable so the finally block can encrypt the tool result
                    // file with the same key.
                    secret_key = clparam.SecretKey;

                    // The login file is read with the secret key; Main uses its user ID, password
                    // and edit flag only in the ID login branch.
                    loginParamFile = new S1CLOCLoginParamFile(clparam.LoginFile, secret_key);
                    // Both paths are taken only after the login file loads, so a failure here
                    // leaves them empty and the result writers skip their work.
                    tool_result_path = clparam.ToolResultFile;
                    receive_result_path = clparam.ReceiveResultFile;
                }
                catch (S1CLOCException e)
                {
                    // ログイン情報ファイルの読み込みエラー
                    S1CLCMLog.error(className_, methodName, 9, e.Code, e.StackTrace);

                    writeErrorInfoFile(clparam.ErrorInfoFile, 3, e.Code, e.Message);
                    DispErrorMsg("", e.Code, e.Message);
                    return 3;
                }
                catch (System.Exception e)
                {
                    S1CLCMLog.error(className_, methodName, 10, "S1CLM0020E", (string)setting["S1CLM0020E"]);
                    S1CLCMLog.error(className_, methodName, 10, "S1CLM0020E", e.Message);
                    writeErrorInfoFile(clparam.ErrorInfoFile, 3, "S1CLM0020E", (string)setting["S1CLM0020E"]);
                    DispErrorMsg("", "S1CLM0020E", (string)setting["S1CLM0020E"]);
                    return 3;
                }

                // プロキシ認証ファイル
                String proxyParam_userid = null;
                String proxyParam_password = null;
                // The proxy file is read only while proxy authentication is on; the
                // direct-connection check below can still switch it off, and then these values are
                // left unused.
                if (useProxyAuth)
                {
                    try
                    {
                        secret_key = clparam.SecretKey;

                        S1CLOCProxyParamFile proxyParamFile = new S1CLOCProxyParamFile(clparam.ProxyFile, secret_key);
                        proxyParam_userid = proxyParamFile.UserID;
                        proxyParam_password = proxyParamFile.Password;
                    }
                    catch (S1CLOCException e)
                    {
                        // プロキシ認証ファイルの読み込みエラー
                        S1CLCMLog.error(className_, methodName, 11, e.Code, e.ToString());

                        writeErrorInfoFile(clparam.ErrorInfoFile, 3, e.Code, e.Message);
                        DispErrorMsg("", e.Code, e.Message);
                        return 3;
                    }
                    catch (System.Exception e)
                    {
                        S1CLCMLog.error(className_, methodName, 12, "S1CLM0020E", (string)setting["S1CLM0020E"]);
                        S1CLCMLog.error(className_, methodName, 12, "S1CLM0020E", e.ToString());

                        writeErrorInfoFile(clparam.ErrorInfoFile, 3, "S1CLM0020E", (string)setting["S1CLM0020E"]);
                        DispErrorMsg("", "S1CLM0020E", (string)setting["S1CLM0020E"]);
                        return 3;
                    }
                }

                // 手続情報取得処理 クラス
                S1CLOAProcInfoReq proc_req = null;
                S1CLOAResponseData proc_res = null;

                // The two cooperation kinds differ only in the log text here; the same URL list is
                // used for both.
                if (clparam.CooperationKind.Equals("05"))
                {
                    S1CLCMLog.trace(className_, methodName, 0, "審査サーバURL取得");
                }
                else
                {
                    S1CLCMLog.trace(className_, methodName, 0, "受付サーバURL取得");
                }

                //-- サーバＵＲＬ
                if (Properties.Settings.Default.SelectURL && !IsSilentMode)
                {
                    // With a single URL no dialog is shown; otherwise the user picks one, and
                    // Cancel ends the run.
                    if (clparam.SeverURLS_num == 1)
                    {
                        selected_url = clparam.SeverURL_first;
                    }
                    else
                    {
                        //複数件の場合は、ＵＲＬを選択するダイアログ表示
                        S1CLOCSelectURL dialog = new S1CLOCSelectURL(clparam.SeverURLS);
                        // The dialog is only reached when the SelectURL setting is on and silent
                        // mode is off; silent runs always use the first URL.
                        dialog.ShowDialog();
                        if (dialog.DialogResult == System.Windows.Forms.DialogResult.OK)
                        {
                            selected_url = dialog.SelectedItem;
                        }
                        else
                        {
                            // Cancel sets proceed_end_process so the log and WebView2 data are
                            // cleaned up, and returns 33 without FinishProcess because no session
                            // exists yet.
                            S1CLCMLog.trace(className_, methodName, 0, "URL選択画面で[キャンセル]ボタンをクリック。");
                            proceed_end_process = true;
                            // The two-argument call writes empty error ID and message elements.
                            writeErrorInfoFile(clparam.ErrorInfoFile, 33);
                            return 33;
                        }
                    }
                }
                else
                {
                    selected_url = clparam.SeverURL_first;
                }

                // プロキシ関連設定
                // OSからプロキシ取得
                // アクセスＵＲＬからプロキシを特定する
                try
                {
                    // A malformed URL throws here and ends the run with exit code 4 and
                    // S1CLM0022E.
                    Uri serverUri = new Uri(selected_url);
                    // GetProxy returns the server URI itself when the system proxy is bypassed for
                    // it; the process-wide default proxy is then cleared so every later request
                    // connects directly.
                    Uri ret = System.Net.WebRequest.DefaultWebProxy.GetProxy(serverUri);
                    if (ret == serverUri)
                    {
                        S1CLCMLog.trace(className_, methodName, 0, "Proxy URI = Server URI  Proxyを使用しない設定にします。");
                        System.Net.WebRequest.DefaultWebProxy = null;
                        proxy = null;
                        if (useProxyAuth)
                        {
                            useProxyAuth = false;
                            S1CLCMLog.trace(className_, methodName, 0, "Proxyを使用しないため、Proxy認証不要に変更します。");
                        }
                    }
                    else
                    {
                        S1CLCMLog.trace(className_, methodName, 0, "Proxyを使用します。");
                        // Otherwise a WebProxy is built from the returned proxy address;
                        // credentials are attached in the loop below.
                        proxy = new WebProxy(ret);
                    }
                }
                catch (System.Exception e)
                {
                    errorCode = "S1CLM0022E";
                    errorMessage = (string)setting[errorCode];
                    writeErrorInfoFile(clparam.ErrorInfoFile, 4, errorCode, errorMessage);
                    DispErrorMsg(selected_url, errorCode, errorMessage);
                    S1CLCMLog.error(className_, methodName, 13, errorCode, errorMessage);
                    S1CLCMLog.error(className_, methodName, 13, errorCode, e.ToString());
                    return 4;
                }

                // AP Dev Version
                String apDevVersion = Application.ProductVersion;

                // 再取得を促す
                Boolean isPostRetry = false;

                // プロキシ認証
                S1CLOCProxyAuthCtrl proxyCtrl = null;

                // 手続情報取得処理
                do
                {
                    // Proxy credentials are gathered before each procedure-info request so that
                    // the request carries them.
                    if (useProxyAuth)
                    {
                        // プロキシ認証画面表示
                        proxyCtrl = null;
                        // A fresh dialog object is made on every pass, so no earlier input carries
                        // over.
                        proxyCtrl = new S1CLOCProxyAuthCtrl();
                        try
                        {
                            // proxy is non-null whenever useProxyAuth is still true, because the
                            // direct-connection path clears both together.
                            proxyCtrl.ProxyServerUrl = proxy.Address.Host;
                        }
                        catch (System.Exception e)
                        {
                            errorCode = "S1CLM0022E";
                            errorMessage = (string)setting[errorCode];
                            writeErrorInfoFile(clparam.ErrorInfoFile, 4, errorCode, errorMessage);
                            DispErrorMsg(selected_url, errorCode, errorMessage);
                            S1CLCMLog.error(className_, methodName, 14, errorCode, errorMessage);
                            S1CLCMLog.error(className_, methodName, 14, errorCode, e.ToString());
                            return 4;
                        }
                        DialogResult result_proxy = DialogResult.OK;
                        // The dialog appears only when the proxy file lacks the user ID or the
                        // password, with the user ID filled in when present; when both are present
                        // no dialog is shown and result_proxy stays OK.
                        if (proxyParam_userid == null || proxyParam_userid.Length == 0 ||
                            proxyParam_password == null || proxyParam_password.Length == 0)
                        {
                            // 自動入力不完全
                            // ユーザIDのみ渡し、パスワードはユーザに入力させる
                            if (proxyParam_userid != null && proxyParam_userid.Length > 0)
                            {
                                proxyCtrl.UserID = proxyParam_userid;
                            }
                            result_proxy = proxyCtrl.ShowDialog();
                        }
                        else
                        {
                            // 自動入力完全
                            proxyCtrl.UserID = proxyParam_userid;
                            proxyCtrl.Password = proxyParam_password;
                        }
                        // OK attaches the credentials and No ends the run; any other result does
                        // neither, so the request goes out without proxy credentials.
                        if (result_proxy == System.Windows.Forms.DialogResult.OK)
                        {
                            S1CLCMLog.trace(className_, methodName, 0, "Proxy認証画面で[認証]ボタンをクリック。またはProxy認証ファイル。");
                            // Proxy に対し 渡す
                            proxy.Credentials = new NetworkCredential(proxyCtrl.UserID, proxyCtrl.Password);
                        }
                        else if (result_proxy == System.Windows.Forms.DialogResult.No)
                        {
                            S1CLCMLog.trace(className_, methodName, 0, "Proxy認証画面で[キャンセル]ボタンをクリック。");
                            // Cancel at the proxy dialog sets proceed_end_process for the final
                            // cleanup and returns 34, again without FinishProcess since no session
                            // exists yet.
                            proceed_end_process = true;
                            writeErrorInfoFile(clparam.ErrorInfoFile, 34);
                            return 34;
                        }
                    }

                    //-- ウェブサービス接続
                    try
                    {
                        // 手続情報取得要求
                        S1CLCMLog.trace(className_, methodName, 0, "手続情報取得機能の呼び出し");
                        proc_req = null;
                        proc_req = new S1CLOAProcInfoReq();
                        // Every web request in this method takes its timeout from the same
                        // setting.
                        proc_req.TimeOut = setting.WebRequest_TimeOut;
                        proc_req.ServletURL = selected_url;
                        proc_req.Proxy = proxy;

                        // The arguments all come from the parsed startup parameters, plus the
                        // program's own version; the suffix of the response's result code decides
                        // what happens next.
                        proc_res = proc_req.request(clparam.PartyCode, clparam.ProcedureID, clparam.ProcedureVersion, clparam.OfficeStyleVersion, apDevVersion, clparam.RawCooperationKind, clparam.ArriveNumber);

                        // The log line shows the old and the new session ID; the first time, the
                        // old one is empty.
                        S1CLCMLog.trace(className_, methodName, 0, "セションID=" + in_SessionID + " -> " + proc_req.SessionID);
                        in_SessionID = proc_req.SessionID;
                        // Clearing isPostRetry after a successful request ends the loop.
                        isPostRetry = false;
                        // cookie
                        cookie = proc_req.CookieCollection;
                    }
                    catch (S1CLOAException e)
                    {
                        //--電子申請システム共通の処理
                        // エラーログ
                        errorCode = "S1CLM0015E";
                        // Both exception kinds give S1CLM0015E and exit code 0x101, and
                        // FinishProcess is still called with whatever session ID is known.
                        errorMessage = (string)setting[errorCode];
                        S1CLCMLog.error(className_, methodName, 15, errorCode, errorMessage);
                        S1CLCMLog.error(className_, methodName, 15, errorCode, e.ToString());

                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x101, errorCode, errorMessage);

                        DispErrorMsg(selected_url, errorCode, errorMessage);

                        FinishProcess(selected_url, in_SessionID, cookie, proxy);

                        return 0x101;
                    }
                    catch (System.Exception e)
                    {
                        errorCode = "S1CLM0015E";
                        errorMessage = (string)setting[errorCode];
                        S1CLCMLog.error(className_, methodName, 16, errorCode, errorMessage);
                        S1CLCMLog.error(className_, methodName, 16, errorCode, e.ToString());

                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x101, errorCode, errorMessage);

                        DispErrorMsg(selected_url, errorCode, errorMessage);

                        FinishProcess(selected_url, in_SessionID, cookie, proxy);

                        return 0x101;
                    }
                } while (isPostRetry);

                //-- 処理結果確認
                Boolean shomei = false;
                String youshikiShikibetsushi = null;
                String youshikiVersion = null;
                String youshikiMeishou = null;
                // A result code ending in W is a warning the user may override, E or S is a
                // failure, and any other suffix goes straight on.
                if (proc_res.kekkaCode.EndsWith("W"))
                {
                    S1CLCMLog.trace(className_, methodName, 0, "手続情報取得で警告コード");

                    // The same rule as DispWarningMsg: silent with ignore gives Yes, silent alone
                    // gives No and stops the run with 0x23, and a shown dialog uses the user's
                    // answer.
                    DialogResult dialogResult = DialogResult.No;
                    if (IsIgnoreMode)
                    {
                        // 警告無視
                        dialogResult = DialogResult.Yes;
                    }
                    if (!IsSilentMode)
                    {
                        // 未サイレント
                        dialogResult = DispWarningMsg(selected_url, proc_res.kekkaCode, (String)proc_res.shousaiJouhou["message"]);
                    }
                    if (dialogResult == System.Windows.Forms.DialogResult.No)
                    {
                        FinishProcess(selected_url, in_SessionID, cookie, proxy);
                        S1CLCMLog.trace(className_, methodName, 0, "手続情報取得 処理中断");
                        S1CLCMLog.warn(className_, methodName, 17, proc_res.kekkaCode, (String)proc_res.shousaiJouhou["message"]);
                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x23);
                        return 0x23;
                    }
                }
                else if (proc_res.kekkaCode.EndsWith("E") ||
                    proc_res.kekkaCode.EndsWith("S"))
                {
                    // An E or S code is logged, written with exit code 0x102 and shown with the
                    // server's own code and message.
                    errorCode = proc_res.kekkaCode;
                    errorMessage = (String)proc_res.shousaiJouhou["message"];
                    S1CLCMLog.error(className_, methodName, 17, errorCode, errorMessage);

                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x102, errorCode, errorMessage);

                    DispErrorMsg(selected_url, errorCode, errorMessage);
                    return 0x102;
                }

                //
                // 詳細コードの取得
                //
                string shousaiCode = proc_res.shousaiCode;
                // The characters of this detail code drive the rest: the first is the
                // authentication mode, the second decides signing, and for kind "05" the third is
                // passed to the mail form.
                S1CLCMLog.trace(className_, methodName, 0, "詳細コード:" + proc_res.shousaiCode);

                char[] shousai_code = null;
                try
                {
                    // Copies the whole string; a null code throws here and ends the run with
                    // S1CLM0016E and 0x103.
                    shousai_code = shousaiCode.ToCharArray(0, shousaiCode.Length);
                }
                catch (System.Exception e)
                {
                    //--電子申請システム共通の処理
                    // エラーログ
                    errorCode = "S1CLM0016E";
                    errorMessage = (string)setting[errorCode];
                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x103, errorCode, errorMessage);
                    DispErrorMsg(selected_url, errorCode, errorMessage);
                    S1CLCMLog.error(className_, methodName, 18, errorCode, errorMessage);
                    S1CLCMLog.error(className_, methodName, 18, errorCode, e.ToString());
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x103;
                }

                // Example: a detail code "12x" gives auth mode '1' (ID login) and no signature,
                // because its second character is '2'; a code shorter than two characters throws
                // at the index below and reaches the outer catch, which returns -1.
                char auth_mode = shousai_code[0];

                // Only the character '1' in the second position requires a signature.
                if (shousai_code[1].Equals('1'))
                {
                    S1CLCMLog.trace(className_, methodName, 0, "要署名");
                    shomei = true;
                }

                // The form identifier, version and name come from the server's detail information;
                // the first two are checked against the arguments below, and all three are used
                // when the XML is built.
                youshikiShikibetsushi = (String)proc_res.shousaiJouhou["youshikiShikibetsushi"];
                youshikiVersion = (String)proc_res.shousaiJouhou["youshikiVersion"];
                youshikiMeishou = (String)proc_res.shousaiJouhou["youshikiMeishou"];

                // Kinds "01", "02" and "03" must not use the number mode, "06" must not use the
                // none mode, and "05" accepts only the ID mode; every refusal returns 0x103 with
                // S1CLM0016E.
                if (clparam.CooperationKind.Equals("01") ||
                    clparam.CooperationKind.Equals("02") ||
                    clparam.CooperationKind.Equals("03"))
                {
                    // 認証方式が暗証番号であってはならない
                    if (auth_mode.Equals(AUTH_MODE_NUMBER))
                    {
                        DispErrorMsg(selected_url, "S1CLM0016E", (String)setting["S1CLM0016E"]);
                        S1CLCMLog.error(className_, methodName, 19, "S1CLM0016E", (String)setting["S1CLM0016E"]);
                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x103, "S1CLM0016E", (String)setting["S1CLM0016E"]);
                        FinishProcess(selected_url, in_SessionID, cookie, proxy);
                        return 0x103;
                    }
                }

                // Kind "06" may use ID or number authentication, but not none.
                if (clparam.CooperationKind.Equals("06"))
                {
                    // 認証方式が認証無しであってはならない
                    if (auth_mode.Equals(AUTH_MODE_NONE))
                    {
                        DispErrorMsg(selected_url, "S1CLM0016E", (String)setting["S1CLM0016E"]);
                        S1CLCMLog.error(className_, methodName, 20, "S1CLM0016E", (String)setting["S1CLM0016E"]);
                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x103, "S1CLM0016E", (String)setting["S1CLM0016E"]);
                        FinishProcess(selected_url, in_SessionID, cookie, proxy);
                        return 0x103;
                    }
                }

                // Kind "05" therefore accepts only the ID mode.
                if (clparam.CooperationKind.Equals("05"))
                {
                    // 認証方式が認証無し、暗証番号の場合、エラー
                    if (auth_mode.Equals(AUTH_MODE_NONE) || auth_mode.Equals(AUTH_MODE_NUMBER))
                    {
                        DispErrorMsg(selected_url, "S1CLM0016E", (String)setting["S1CLM0016E"]);
                        S1CLCMLog.error(className_, methodName, 21, "S1CLM0016E", (String)setting["S1CLM0016E"]);
                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x103, "S1CLM0016E", (String)setting["S1CLM0016E"]);
                        FinishProcess(selected_url, in_SessionID, cookie, proxy);
                        return 0x103;
                    }
                }

                // The procedure ID and version given at startup must equal what the server
                // returned; Equals is called on the startup values, so a missing server value
                // counts as a mismatch.
                if (!clparam.ProcedureID.Equals(youshikiShikibetsushi) ||
                    !clparam.ProcedureVersion.Equals(youshikiVersion))
                {
                    DispErrorMsg(selected_url, "S1CLM0016E", (String)setting["S1CLM0016E"]);
                    S1CLCMLog.error(className_, methodName, 22, "S1CLM0016E", (String)setting["S1CLM0016E"]);
                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x103, "S1CLM0016E", (String)setting["S1CLM0016E"]);
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x103;
                }

                //---画面制御分岐
                switch (auth_mode)
                {
                    //-- ログイン画面表示処理
                    case AUTH_MODE_ID:
                        // ID login branch: the form receives the current connection state and,
                        // when login succeeds, hands back the session, cookies and credentials.
                        S1CLOCLoginCtrl login = new S1CLOCLoginCtrl();
                        login.FormBorderStyle = FormBorderStyle.SizableToolWindow;

                        // 呼びだし引数の詰め込み
                        login.ServletUrl = selected_url;
                        login.Proxy = proxy;
                        login.SessionID = in_SessionID;
                        login.CookieCollection = cookie;
                        // The credentials come from the login file and may be empty.
                        login.UserID = loginParamFile.UserID;
                        login.Password = loginParamFile.Password;

                        // ユーザID入力欄の編集可否
                        login.DisableUidEdit = loginParamFile.DisableUseridEdit;

                        DialogResult result_login;
                        // The dialog opens only in visible mode when the login file lacks a user
                        // ID or password; otherwise the login runs without a dialog, and a Retry
                        // result opens the dialog with the password cleared, even in silent mode.
                        if (!IsSilentMode && (string.IsNullOrEmpty(loginParamFile.Password) || string.IsNullOrEmpty(loginParamFile.UserID)))
                        {
                            S1CLCMLog.trace(className_, methodName, 0, "ログイン画面制御呼び出し");
                            result_login = login.ShowDialog();
                        }
                        else
                        {
                            S1CLCMLog.trace(className_, methodName, 0, "ダイアログ表示なしのログイン制御呼び出し");
                            result_login = login.loginWithoutDialog();
                            if (result_login == DialogResult.Retry)
                            {
                                // 再ログインのためログイン画面を表示
                                S1CLCMLog.trace(className_, methodName, 0, "再ログインのためログイン画面制御呼び出し");
                                login.Password = "";
                                result_login = login.ShowDialog();
                            }
                        }

                        // Even on failure, credentials typed into the dialog are kept when it
                        // reached the server, so the tool result file records them.
                        if (result_login != DialogResult.OK)
                        {
                            if (login.IsConnectedFromDialog)
                            {
                                user_id = login.SendUserIdFromDialog;
                                password = login.SendPasswordFromDialog;
                            }

                            // Abort means the form met a server error; its own code and message go
                            // to the error-info file and 514 is returned.
                            if (result_login == DialogResult.Abort)
                            {
                                errorCode = login.ErrorCode;
                                errorMessage = login.ErrorMessage;

                                writeErrorInfoFile(clparam.ErrorInfoFile, 514, errorCode, errorMessage);

                                S1CLCMLog.trace(className_, methodName, 0, "ログイン画面制御 サーバエラー");
                                return 514;
                            }
                            else if (result_login == DialogResult.No)
                            {
                                // The newest session and cookies are taken over before
                                // FinishProcess, so the end request matches the server's current
                                // session.
                                if (!string.IsNullOrEmpty(login.SessionID) && !(in_SessionID.Equals(login.SessionID)))
                                {
                                    S1CLCMLog.trace(className_, methodName, 0, "セションID=" + in_SessionID + " -> " + login.SessionID);
                                    in_SessionID = login.SessionID;
                                }
                                if (login.CookieCollection != null)
                                {
                                    cookie = login.CookieCollection;
                                }

                                // WARNING_NO returns 0x25 and writes the error details only in
                                // silent mode, SYSTEM_CANCEL returns 0x201 with details, and any
                                // other cancel returns 0x24 with none.
                                int ret = 0; // 本体終了コード用
                                if (login.CancelOperation == S1CLOCLogin.enumCANCELOPERATION.WARNING_NO)
                                {
                                    ret = 0x25;
                                    S1CLCMLog.warn(className_, methodName, 37, login.ErrorCode, login.ErrorMessage);
                                    if (IsSilentMode)
                                    {
                                        writeErrorInfoFile(clparam.ErrorInfoFile, ret, login.ErrorCode, login.ErrorMessage);
                                    }
                                    else
                                    {
                                        writeErrorInfoFile(clparam.ErrorInfoFile, ret);
                                    }
                                }
                                else if (login.CancelOperation == S1CLOCLogin.enumCANCELOPERATION.SYSTEM_CANCEL)
                                {
                                    ret = 0x201;
                                    writeErrorInfoFile(clparam.ErrorInfoFile, ret, login.ErrorCode, login.ErrorMessage);
                                    S1CLCMLog.error(className_, methodName, 37, login.ErrorCode, login.ErrorMessage);
                                }
                                else
                                {
                                    ret = 0x24;  // 処理中断
                                    writeErrorInfoFile(clparam.ErrorInfoFile, ret);
                                    S1CLCMLog.warn(className_, methodName, 37, login.ErrorCode, login.ErrorMessage);
                                }

                                S1CLCMLog.trace(className_, methodName, 0, "ログイン画面制御 処理中断");

                                FinishProcess(selected_url, in_SessionID, cookie, proxy);

                                return ret;
                            }
                            else
                            {
                                S1CLCMLog.trace(className_, methodName, 0, "ログイン画面制御 内部エラー");
                                if (!string.IsNullOrEmpty(login.SessionID) && !(in_SessionID.Equals(login.SessionID)))
                                {
                                    S1CLCMLog.trace(className_, methodName, 0, "セションID=" + in_SessionID + " -> " + login.SessionID);
                                    in_SessionID = login.SessionID;
                                }
                                if (login.CookieCollection != null)
                                {
                                    cookie = login.CookieCollection;
                                }

                                // For an internal error the message text is looked up in settings
                                // by the form's error code, not taken from the form.
                                errorCode = login.ErrorCode;
                                errorMessage = (string)setting[errorCode];

                                writeErrorInfoFile(clparam.ErrorInfoFile, 0x201, errorCode, errorMessage);

                                FinishProcess(selected_url, in_SessionID, cookie, proxy);

                                return 0x201;
                            }
                        }
                        // This user ID is later handed to the certificate form when signing is
                        // required.
                        ulc_user_id = login.UserID;

                        // 処理結果ファイル出力用
                        user_id = login.UserID;
                        // ユーザ画面で入力したパスワードを退避
                        password = login.Password;

                        // Reaching this line is the only way login_success becomes true.
                        login_success = true;

                        // The login may have started a new session; only a non-empty ID that
                        // differs replaces the current one.
                        if (!string.IsNullOrEmpty(login.SessionID) && !(in_SessionID.Equals(login.SessionID)))
                        {
                            S1CLCMLog.trace(className_, methodName, 0, "セションID=" + in_SessionID + " -> " + login.SessionID);
                            in_SessionID = login.SessionID;
                        }
                        if (login.CookieCollection != null)
                        {
                            cookie = login.CookieCollection;
                        }

                        break;

                    //-- 問合せ入力画面表示処理
                    case AUTH_MODE_NUMBER:
                        // Number-mode branch: the inquiry form always opens as a dialog, even in
                        // silent mode.
                        S1CLCMLog.trace(className_, methodName, 0, "問合せ入力画面制御呼び出し");
                        S1CLOCInquiryCtrl inquiry = new S1CLOCInquiryCtrl();
                        inquiry.FormBorderStyle = FormBorderStyle.SizableToolWindow;
                        // 呼びだし引数の詰め込み
                        inquiry.ServletUrl = selected_url;
                        inquiry.Proxy = proxy;
                        inquiry.SessionID = in_SessionID;
                        inquiry.CookieCollection = cookie;
                        DialogResult result_inquiry = inquiry.ShowDialog();
                        // Abort returns 514, OK continues past the branch, No returns 0x26 with
                        // the form's details, and any other result returns 0x201 with the text
                        // looked up by the form's code.
                        if (result_inquiry == System.Windows.Forms.DialogResult.Abort)
                        {
                            errorCode = inquiry.ErrorCode;
                            errorMessage = inquiry.ErrorMessage;

                            writeErrorInfoFile(clparam.ErrorInfoFile, 514, errorCode, errorMessage);

                            S1CLCMLog.trace(className_, methodName, 0, "問合せ入力画面制御 サーバエラー");
                            FinishProcess(selected_url, in_SessionID, cookie, proxy);
                            return 514;
                        }
                        else if (result_inquiry == System.Windows.Forms.DialogResult.OK)
                        {
                            // 無し
                        }
                        else if (result_inquiry == System.Windows.Forms.DialogResult.No)
                        {
                            if (!string.IsNullOrEmpty(inquiry.SessionID) && !(in_SessionID.Equals(inquiry.SessionID)))
                            {
                                S1CLCMLog.trace(className_, methodName, 0, "セションID=" + in_SessionID + " -> " + inquiry.SessionID);
                                in_SessionID = inquiry.SessionID;
                            }
                            if (inquiry.CookieCollection != null)
                            {
                                cookie = inquiry.CookieCollection;
                            }
                            S1CLCMLog.warn(className_, methodName, 0, inquiry.ErrorCode, inquiry.ErrorMessage);

                            writeErrorInfoFile(clparam.ErrorInfoFile, 0x26, inquiry.ErrorCode, inquiry.ErrorMessage);

                            S1CLCMLog.trace(className_, methodName, 0, "問合せ入力画面制御 処理中断");

                            FinishProcess(selected_url, in_SessionID, cookie, proxy);

                            return 0x26;
                        }
                        else
                        {
                            if (!string.IsNullOrEmpty(inquiry.SessionID) && !(in_SessionID.Equals(inquiry.SessionID)))
                            {
                                S1CLCMLog.trace(className_, methodName, 0, "セションID=" + in_SessionID + " -> " + inquiry.SessionID);
                                in_SessionID = inquiry.SessionID;
                            }
                            if (inquiry.CookieCollection != null)
                            {
                                cookie = inquiry.CookieCollection;
                            }

                            errorCode = inquiry.ErrorCode;
                            errorMessage = (string)setting[errorCode];

                            writeErrorInfoFile(clparam.ErrorInfoFile, 0x201, errorCode, errorMessage);

                            S1CLCMLog.trace(className_, methodName, 0, "問合せ入力画面制御 内部エラー");
                            FinishProcess(selected_url, in_SessionID, cookie, proxy);
                            return 0x201;
                        }

                        // After OK, the form's session and cookies become current, as in the login
                        // branch.
                        if (!string.IsNullOrEmpty(inquiry.SessionID) && !(in_SessionID.Equals(inquiry.SessionID)))
                        {
                            S1CLCMLog.trace(className_, methodName, 0, "セションID=" + in_SessionID + " -> " + inquiry.SessionID);
                            in_SessionID = inquiry.SessionID;
                        }
                        if (inquiry.CookieCollection != null)
                        {
                            cookie = inquiry.CookieCollection;
                        }

                        break;
                }

                // 申請書ファイルパス
                String shinseishoin_file = null;
                try
                {
                    S1CLCMLog.trace(className_, methodName, 0, "OFFICE申請書ファイルパス取得");
                    // Each path from the parser is added to the temp list as soon as it is
                    // obtained, so the finally block deletes it even if a later step fails.
                    shinseishoin_file = clparam.getOFFICEApplicationFile();
                    tmpFileList.Add(shinseishoin_file);
                }
                catch (S1CLOCException e)
                {
                    errorCode = e.Code;
                    errorMessage = e.Message;
                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x301, errorCode, errorMessage);
                    DispErrorMsg(selected_url, e.Code, e.Message);
                    S1CLCMLog.error(className_, methodName, 23, e.Code, e.ToString());
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x301;
                }
                catch (System.Exception e)
                {
                    errorCode = "S1CLM0004E";
                    errorMessage = (string)setting[errorCode];
                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x301, errorCode, errorMessage);
                    DispErrorMsg(selected_url, "S1CLM0004E", (String)setting["S1CLM0004E"]);
                    S1CLCMLog.error(className_, methodName, 24, "S1CLM0004E", e.ToString());
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x301;
                }

                // 階層化XMLファイルパス
                String structure_xml_file = null;
                try
                {
                    S1CLCMLog.trace(className_, methodName, 0, "階層化XMLファイルパス取得");
                    // The structured XML file becomes the content of the application document
                    // built below.
                    structure_xml_file = clparam.getStructureXMLFile();
                    tmpFileList.Add(structure_xml_file);
                }
                catch (S1CLOCException e)
                {
                    errorCode = e.Code;
                    errorMessage = e.Message;
                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x301, errorCode, errorMessage);
                    DispErrorMsg(selected_url, e.Code, e.Message);
                    S1CLCMLog.error(className_, methodName, 25, e.Code, e.ToString());
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x301;
                }
                catch (System.Exception e)
                {
                    errorCode = "S1CLM0006E";
                    errorMessage = (string)setting[errorCode];
                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x301, errorCode, errorMessage);
                    DispErrorMsg(selected_url, "S1CLM0006E", (String)setting["S1CLM0006E"]);
                    S1CLCMLog.error(className_, methodName, 26, "S1CLM0006E", e.ToString());
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x301;
                }

                //-- 添付ファイル一覧
                S1CLOCAtachFileList attach_file_list = null;
                try
                {
                    S1CLCMLog.trace(className_, methodName, 0, "添付ファイル一覧取得");
                    // The list file itself is deleted at the end; its Files collection is later
                    // passed to the builder, the certificate form and the send request.
                    attach_file_list = clparam.getAttachFileList();
                    tmpFileList.Add(attach_file_list.FilePath);
                }
                catch (S1CLOCException e)
                {
                    errorCode = e.Code;
                    errorMessage = e.Message;
                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x301, errorCode, errorMessage);
                    DispErrorMsg(selected_url, e.Code, e.Message);
                    S1CLCMLog.error(className_, methodName, 27, e.Code, e.ToString());
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x301;
                }
                catch (System.Exception e)
                {
                    errorCode = "S1CLM0008E";
                    errorMessage = (string)setting[errorCode];
                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x301, errorCode, errorMessage);
                    DispErrorMsg(selected_url, "S1CLM0008E", (String)setting["S1CLM0008E"]);
                    S1CLCMLog.error(className_, methodName, 28, "S1CLM0008E", e.ToString());
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x301;
                }

                // 委任状登録証ファイルパス
                String letter_file_path = null;
                // The letter-of-proxy file is fetched only for kind "02"; for every other kind
                // letter_file_path stays null when it is passed to the send request.
                if (clparam.CooperationKind.Equals("02"))
                {
                    try
                    {
                        S1CLCMLog.trace(className_, methodName, 0, "委任状登録証ファイルパス取得");
                        letter_file_path = clparam.getLetterOfProxyFile();
                        tmpFileList.Add(letter_file_path);
                    }
                    catch (S1CLOCException e)
                    {
                        errorCode = e.Code;
                        errorMessage = e.Message;
                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x301, errorCode, errorMessage);
                        DispErrorMsg(selected_url, e.Code, e.Message);
                        S1CLCMLog.error(className_, methodName, 29, e.Code, e.ToString());
                        FinishProcess(selected_url, in_SessionID, cookie, proxy);
                        return 0x301;
                    }
                    catch (System.Exception e)
                    {
                        errorCode = "S1CLM0013E";
                        errorMessage = (string)setting[errorCode];
                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x301, errorCode, errorMessage);
                        DispErrorMsg(selected_url, "S1CLM0013E", (String)setting["S1CLM0013E"]);
                        S1CLCMLog.error(className_, methodName, 30, "S1CLM0013E", e.ToString());
                        FinishProcess(selected_url, in_SessionID, cookie, proxy);
                        return 0x301;
                    }
                }

                // 申請データ
                S1CLOAApplicationData data = new S1CLOAApplicationData();

                // 処理結果
                XmlDocument app_doc = null;
                try
                {
                    // Kind "04" is built with buildLetter and no attachment list; every other kind
                    // is built with buildApplication, which also gets the attachment files.
                    if (clparam.CooperationKind.Equals("04"))
                    {
                        S1CLCMLog.trace(className_, methodName, 0, "委任状登録 XML構成管理化機能呼び出し");
                        app_doc = data.buildLetter(clparam.PartyCode,
                            youshikiShikibetsushi, youshikiVersion, youshikiMeishou,
                            structure_xml_file);
                    }
                    else
                    {
                        S1CLCMLog.trace(className_, methodName, 0, "委任状登録以外 XML構成管理化機能呼び出し");
                        app_doc = data.buildApplication(clparam.PartyCode,
                            youshikiShikibetsushi, youshikiVersion, youshikiMeishou,
                            structure_xml_file, attach_file_list.Files);
                    }
                }
                catch (S1CLOAException e)
                {
                    //--電子申請システム共通の処理
                    // エラーログ
                    errorCode = "S1CLM0018E";
                    errorMessage = (string)setting[errorCode];
                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x301, errorCode, errorMessage);
                    DispErrorMsg(selected_url, errorCode, errorMessage);
                    S1CLCMLog.error(className_, methodName, 31, e.Code, e.ToString());
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x301;
                }
                catch (System.Exception e)
                {
                    errorCode = "S1CLM0018E";
                    errorMessage = (string)setting[errorCode];
                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x301, errorCode, errorMessage);
                    DispErrorMsg(selected_url, "S1CLM0018E", (String)setting["S1CLM0018E"]);
                    S1CLCMLog.error(className_, methodName, 32, "S1CLM0018E", e.ToString());
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x301;
                }

                //--署名あり
                if (shomei)
                {
                    // The certificate form is built inside a try so construction failures end the
                    // run with 0x302 before any dialog opens.
                    S1CLOCCertCtrl cert_ctrl = null;

                    try
                    {
                        // The form receives the attachment files only when the list holds at least
                        // one.
                        if (attach_file_list != null && attach_file_list.Files.Count != 0)
                        {
                            S1CLCMLog.trace(className_, methodName, 0, "添付ファイル有り 証明書管理画面制御呼び出し");
                            cert_ctrl = new S1CLOCCertCtrl(app_doc, attach_file_list.Files, ulc_user_id);
                        }
                        else
                        {
                            S1CLCMLog.trace(className_, methodName, 0, "添付ファイル無し 証明書管理画面制御呼び出し");
                            cert_ctrl = new S1CLOCCertCtrl(app_doc, ulc_user_id);
                        }
                        cert_ctrl.FormBorderStyle = FormBorderStyle.SizableToolWindow;
                        cert_ctrl.ServletUrl = selected_url;
                    }
                    catch (S1CLOCException e)
                    {
                        errorCode = e.Code;
                        errorMessage = e.Message;
                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x302, errorCode, errorMessage);
                        DispErrorMsg(selected_url, errorCode, errorMessage);
                        S1CLCMLog.error(className_, methodName, 33, errorCode, errorMessage);
                        FinishProcess(selected_url, in_SessionID, cookie, proxy);
                        return 0x302;
                    }
                    catch (System.Exception e)
                    {
                        errorCode = "S1CLM0992E";
                        errorMessage = (string)setting[errorCode];
                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x302, errorCode, errorMessage);
                        DispErrorMsg(selected_url, errorCode, errorMessage);
                        S1CLCMLog.error(className_, methodName, 34, errorCode, e.ToString());
                        FinishProcess(selected_url, in_SessionID, cookie, proxy);
                        return 0x302;
                    }

                    //--画面表示
                    DialogResult res = cert_ctrl.ShowDialog();
                    //--処理結果確認
                    if (res != DialogResult.OK)
                    {
                        // FinishProcess runs for every non-OK result; No then returns 0x27, and
                        // any other result returns 0x302 with the text looked up by the form's
                        // error code.
                        FinishProcess(selected_url, in_SessionID, cookie, proxy);

                        if (res == DialogResult.No)
                        {
                            writeErrorInfoFile(clparam.ErrorInfoFile, 0x27);

                            S1CLCMLog.trace(className_, methodName, 0, "証明書管理画面制御 処理中断");
                            return 0x27;
                        }
                        else
                        {
                            S1CLCMLog.trace(className_, methodName, 0, "証明書管理画面制御 内部エラー");

                            errorCode = cert_ctrl.ErrorCode;
                            errorMessage = (string)setting[errorCode];

                            writeErrorInfoFile(clparam.ErrorInfoFile, 0x302, errorCode, errorMessage);

                            S1CLCMLog.error(className_, methodName, 35, errorCode, errorMessage);
                            return 0x302;
                        }
                    }
                    // When the form produced signed bytes they replace the application document; a
                    // null result leaves the unsigned document in place.
                    if (cert_ctrl.sign != null)
                    {
                        S1CLCMLog.trace(className_, methodName, 0, "署名付きデータ置換");
                        MemoryStream ms = null;
                        try
                        {
                            ms = new MemoryStream(cert_ctrl.sign);
                            // Load replaces the whole document; bytes that do not parse as XML end
                            // the run with 0x303, and the finally below closes the stream in both
                            // cases.
                            app_doc.Load(ms);
                        }
                        catch (System.Exception e)
                        {
                            errorCode = "S1CLM0011E";
                            errorMessage = (string)setting[errorCode];

                            writeErrorInfoFile(clparam.ErrorInfoFile, 0x303, errorCode, errorMessage);

                            DispErrorMsg(selected_url, "S1CLM0011E", (String)setting["S1CLM0011E"]);
                            S1CLCMLog.error(className_, methodName, 36, "S1CLM0011E", e.ToString());
                            FinishProcess(selected_url, in_SessionID, cookie, proxy);
                            return 0x303;
                        }
                        finally
                        {
                            if (ms != null)
                            {
                                ms.Close();
                            }
                        }
                    }
                }

                //--申請データファイルパスの取得
                String app_file_path = null;

                S1CLCMLog.trace(className_, methodName, 0, "申請データ一時保存");
                // A fixed file name in the per-run temp folder, so each run overwrites the
                // previous file.
                app_file_path = Path.Combine(tmp_folder, TMP_APPLICATION_DOCUMENT_FILE);
                String xml_declaration = "<?xml version=\"1.0\" encoding=\"UTF-8\" ?>";
                // The declaration is prepended as text and GetBytes adds no byte order mark; for
                // example OuterXml "<a/>" is saved as the declaration followed directly by "<a/>".
                String xml_data = xml_declaration + app_doc.OuterXml;
                File.WriteAllBytes(app_file_path, System.Text.Encoding.UTF8.GetBytes(xml_data));
                // Added only after the write, so the finally block deletes it.
                tmpFileList.Add(app_file_path);

                //--申請データ送信依頼
                S1CLOADataSendReq send = null;
                S1CLOAResponseData send_res = null;

                try
                {
                    S1CLCMLog.trace(className_, methodName, 0, "申請データ送信依頼機能呼び出し");
                    // The send request carries the session and cookies gathered so far and returns
                    // new cookies when the server sets any.
                    send = new S1CLOADataSendReq();
                    send.TimeOut = setting.WebRequest_TimeOut;
                    send.ServletURL = selected_url;
                    send.Proxy = proxy;
                    send.SessionID = in_SessionID;
                    send.CookieCollection = cookie;

                    // attach_file_list.Files is used even for kind "04". getAttachFileList has already
                    // succeeded by this point, so attach_file_list is not null here.
                    send_res = send.request(app_file_path,
                        shinseishoin_file, attach_file_list.Files, letter_file_path);

                    if (send.CookieCollection != null)
                    {
                        cookie = send.CookieCollection;
                    }

                    // A warning the user refuses ends the run with 0x28; an accepted warning
                    // reaches the E/S check below, which a code ending in W cannot meet.
                    if (send_res.kekkaCode.EndsWith("W"))
                    {
                        S1CLCMLog.trace(className_, methodName, 0, "申請データ送信依頼機能で警告コード");

                        if (DispWarningMsg(selected_url, send_res.kekkaCode, (String)send_res.shousaiJouhou["message"]) == System.Windows.Forms.DialogResult.No)
                        {
                            writeErrorInfoFile(clparam.ErrorInfoFile, 0x28);

                            S1CLCMLog.trace(className_, methodName, 0, "申請データ送信依頼機能 処理中断");

                            FinishProcess(selected_url, in_SessionID, cookie, proxy);

                            return 0x28;
                        }
                    }

                    // Send failures reported by the server return 0x402 with the server's own code
                    // and message.
                    if (send_res.kekkaCode.EndsWith("E") ||
                        send_res.kekkaCode.EndsWith("S"))
                    {
                        errorCode = send_res.kekkaCode;
                        errorMessage = (String)send_res.shousaiJouhou["message"];
                        S1CLCMLog.error(className_, methodName, 37, errorCode, errorMessage);

                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x402, errorCode, errorMessage);

                        DispErrorMsg(selected_url, errorCode, errorMessage);
                        return 0x402;
                    }
                }
                catch (S1CLOAException e)
                {
                    //--電子申請システム共通の処理
                    // エラーログ
                    errorCode = "S1CLM0015E";
                    errorMessage = (string)setting[errorCode];

                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x401, errorCode, errorMessage);

                    DispErrorMsg(selected_url, errorCode, errorMessage);
                    S1CLCMLog.error(className_, methodName, 38, errorCode, errorMessage);
                    S1CLCMLog.error(className_, methodName, 38, e.Code, e.ToString());
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x401;
                }
                catch (System.Exception e)
                {
                    errorCode = "S1CLM0015E";
                    errorMessage = (string)setting[errorCode];
                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x401, errorCode, errorMessage);
                    DispErrorMsg(selected_url, "S1CLM0015E", (String)setting["S1CLM0015E"]);
                    S1CLCMLog.error(className_, methodName, 39, errorCode, errorMessage);
                    S1CLCMLog.error(className_, methodName, 39, errorCode, e.ToString());
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x401;
                }

                //--送信確認
                S1CLOCCorrespondenceCtrl corresp_ctrl = null;
                S1CLOCCorrespondenceMailCtrl mailcorresp_ctrl = null;
                // The loop repeats only for kinds "06" and "05" when the user answers No at the
                // send confirmation; each input form is created on the first pass and reused on
                // later ones.
                Boolean while_flag = true;
                S1CLCMLog.trace(className_, methodName, 0, "送信確認制御機能呼び出し");
                while (while_flag)
                {
                    // Kind "06" in visible mode shows the correspondence form first: Abort returns
                    // 0x602, No returns 0x29, OK continues, and any other result returns 0x601.
                    if (clparam.CooperationKind.Equals("06") &&
                    !IsSilentMode)
                    {
                        if (corresp_ctrl == null)
                        {
                            corresp_ctrl = new S1CLOCCorrespondenceCtrl();
                        }
                        S1CLCMLog.trace(className_, methodName, 0, "通信欄入力画面制御呼び出し");
                        corresp_ctrl.FormBorderStyle = FormBorderStyle.SizableToolWindow;
                        corresp_ctrl.ServletUrl = selected_url;
                        corresp_ctrl.Proxy = proxy;
                        corresp_ctrl.SessionID = in_SessionID;
                        corresp_ctrl.CookieCollection = cookie;
                        DialogResult result_corresp = corresp_ctrl.ShowDialog();
                        if (corresp_ctrl.CookieCollection != null)
                        {
                            cookie = corresp_ctrl.CookieCollection;
                        }
                        if (result_corresp == System.Windows.Forms.DialogResult.Abort)
                        {
                            errorCode = corresp_ctrl.ErrorCode;
                            errorMessage = corresp_ctrl.ErrorMessage;

                            writeErrorInfoFile(clparam.ErrorInfoFile, 0x602, errorCode, errorMessage);

                            S1CLCMLog.trace(className_, methodName, 0, "通信欄入力画面制御 サーバエラー");
                            return 0x602;
                        }
                        else if (result_corresp == System.Windows.Forms.DialogResult.OK)
                        {
                            // 続行
                        }
                        else if (result_corresp == System.Windows.Forms.DialogResult.No)
                        {
                            // 何もせずに終了(元に戻ることはしない)

                            writeErrorInfoFile(clparam.ErrorInfoFile, 0x29);

                            S1CLCMLog.trace(className_, methodName, 0, "通信欄入力画面制御 処理中断");

                            FinishProcess(selected_url, in_SessionID, cookie, proxy);

                            return 0x29;
                        }
                        else
                        {
                            errorCode = corresp_ctrl.ErrorCode;
                            errorMessage = (string)setting[errorCode];

                            writeErrorInfoFile(clparam.ErrorInfoFile, 0x601, errorCode, errorMessage);

                            S1CLCMLog.trace(className_, methodName, 0, "通信欄入力画面制御 内部エラー");

                            FinishProcess(selected_url, in_SessionID, cookie, proxy);

                            return 0x601;
                        }
                    }

                    if (clparam.CooperationKind.Equals("05") &&
                    !IsSilentMode)
                    {
                        if (mailcorresp_ctrl == null)
                        {
                            // The mail form receives the third character of the detail code, so
                            // kind "05" needs a detail code of at least three characters.
                            mailcorresp_ctrl = new S1CLOCCorrespondenceMailCtrl(shousai_code[2]);
                        }
                        S1CLCMLog.trace(className_, methodName, 0, "通信欄/メール内容入力画面制御呼び出し");
                        mailcorresp_ctrl.FormBorderStyle = FormBorderStyle.SizableToolWindow;
                        mailcorresp_ctrl.ServletUrl = selected_url;
                        mailcorresp_ctrl.Proxy = proxy;
                        mailcorresp_ctrl.SessionID = in_SessionID;
                        mailcorresp_ctrl.CookieCollection = cookie;
                        // The default texts come from the send response's detail information;
                        // Abort returns 0x702, No 0x2A and any other non-OK result 0x701.
                        mailcorresp_ctrl.DefaultColmn = (String)send_res.shousaiJouhou["tsuushinran"];
                        mailcorresp_ctrl.DefaultMailTitle = (String)send_res.shousaiJouhou["mailTitle"];
                        mailcorresp_ctrl.DefaultMailText = (String)send_res.shousaiJouhou["mailHombun"];
                        DialogResult result_mailcorresp = mailcorresp_ctrl.ShowDialog();
                        if (mailcorresp_ctrl.CookieCollection != null)
                        {
                            cookie = mailcorresp_ctrl.CookieCollection;
                        }
                        if (result_mailcorresp == System.Windows.Forms.DialogResult.Abort)
                        {
                            errorCode = mailcorresp_ctrl.ErrorCode;
                            errorMessage = mailcorresp_ctrl.ErrorMessage;

                            writeErrorInfoFile(clparam.ErrorInfoFile, 0x702, errorCode, errorMessage);

                            S1CLCMLog.trace(className_, methodName, 0, "通信欄/メール内容入力画面制御 サーバエラー");
                            return 0x702;
                        }
                        else if (result_mailcorresp == System.Windows.Forms.DialogResult.OK)
                        {
                            // 続行
                        }
                        else if (result_mailcorresp == System.Windows.Forms.DialogResult.No)
                        {
                            // 何もせずに終了(元に戻ることはしない)
                            writeErrorInfoFile(clparam.ErrorInfoFile, 0x2A);
                            S1CLCMLog.trace(className_, methodName, 0, "通信欄/メール内容入力画面制御 処理中断");
                            FinishProcess(selected_url, in_SessionID, cookie, proxy);
                            return 0x2A;
                        }
                        else
                        {
                            errorCode = "S1CLM0992E";
                            errorMessage = (string)setting[errorCode];

                            writeErrorInfoFile(clparam.ErrorInfoFile, 0x701, errorCode, errorMessage);

                            S1CLCMLog.trace(className_, methodName, 0, "通信欄/メール内容入力画面制御 内部エラー");
                            FinishProcess(selected_url, in_SessionID, cookie, proxy);
                            return 0x701;
                        }
                    }

                    S1CLCMLog.trace(className_, methodName, 0, "送信確認画面制御機能呼び出し");

                    String message = null;
                    // Kind "01" shows its own confirmation text; every other kind shares the
                    // general one.
                    if (clparam.CooperationKind.Equals("01"))
                    {
                        // 届出・申請の新規登録
                        message = setting.Transmission_Confirm_New_Msg;
                    }
                    else
                    {
                        // 上記以外
                        message = setting.Transmission_Confirm_Msg;
                    }
                    // Silent mode skips the question and counts as Yes, so the loop always ends on
                    // its first pass.
                    DialogResult confirm_result = DialogResult.Yes;
                    if (!IsSilentMode)
                    {
                        confirm_result = MessageBox.Show("URL　" + selected_url + "\n\n" + message,
                            setting.MainCtrl_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Information);
                    }

                    if (confirm_result == System.Windows.Forms.DialogResult.No)
                    {
                        S1CLCMLog.trace(className_, methodName, 0, "送信確認画面制御機能 いいえ選択");
                        // For "06" and "05", No goes back to the input form; for every other kind
                        // it ends the session and returns 0x2B.
                        if (clparam.CooperationKind.Equals("06") ||
                            clparam.CooperationKind.Equals("05"))
                        {
                            // 通信欄入力がある場合は、手前の画面に戻る
                            S1CLCMLog.trace(className_, methodName, 0, "送信確認画面制御機能 元に戻る");
                            while_flag = true;
                        }
                        else
                        {
                            writeErrorInfoFile(clparam.ErrorInfoFile, 0x2B);

                            //-- 処理終了応答要求実行
                            FinishProcess(selected_url, in_SessionID, cookie, proxy);

                            S1CLCMLog.trace(className_, methodName, 0, "送信確認画面制御機能 処理中断");
                            return 0x2B;
                        }
                    }
                    else
                    {
                        while_flag = false;
                        S1CLCMLog.trace(className_, methodName, 0, "送信確認画面制御機能 ループ終了");
                    }
                }

                //--送信確認依頼
                S1CLOASendConfirmReq confirmReq = null;
                S1CLOAResponseData confirm_res = null;

                // html一時ファイルのファイル名
                string tmpHtmlFile = Path.Combine(tmp_folder, TMP_HTML_FILE);

                S1CLCMLog.trace(className_, methodName, 0, "送信確認依頼機能呼び出し");
                String toutatsu = "";
                // 0x1000, which is 4096, is the code that counts as success below; the confirm
                // response overwrites it.
                int resultCode = 0x1000;
                try
                {
                    confirmReq = new S1CLOASendConfirmReq();
                    confirmReq.TimeOut = setting.WebRequest_TimeOut;
                    confirmReq.ServletURL = selected_url;
                    confirmReq.Proxy = proxy;
                    confirmReq.SessionID = in_SessionID;
                    confirmReq.CookieCollection = cookie;
                    // The send-confirm request uses the same session and cookies and may return
                    // newer cookies.
                    confirm_res = confirmReq.request();

                    if (confirmReq.CookieCollection != null)
                    {
                        cookie = confirmReq.CookieCollection;
                    }

                    // A warning the user refuses returns 0x2C after ending the session; E or S
                    // returns 0x502 with the server's own code and message.
                    if (confirm_res.kekkaCode.EndsWith("W"))
                    {
                        S1CLCMLog.trace(className_, methodName, 0, "送信確認依頼機能　警告コード");

                        if (DispWarningMsg(selected_url, confirm_res.kekkaCode, (String)confirm_res.shousaiJouhou["message"]) == System.Windows.Forms.DialogResult.No)
                        {
                            writeErrorInfoFile(clparam.ErrorInfoFile, 0x2C);

                            FinishProcess(selected_url, in_SessionID, cookie, proxy);

                            S1CLCMLog.trace(className_, methodName, 0, "送信確認依頼機能 処理中断");
                            return 0x2C;
                        }
                    }
                    else if (confirm_res.kekkaCode.EndsWith("E") ||
                        confirm_res.kekkaCode.EndsWith("S"))
                    {
                        errorCode = confirm_res.kekkaCode;
                        errorMessage = (String)confirm_res.shousaiJouhou["message"];
                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x502, errorCode, errorMessage);
                        DispErrorMsg(selected_url, errorCode, errorMessage);
                        S1CLCMLog.error(className_, methodName, 40, confirm_res.kekkaCode, (String)confirm_res.shousaiJouhou["message"]);
                        return 0x502;
                    }

                    // Kind "05" gets no confirmation HTML, so its HTML file is never written and
                    // no arrival form is shown.
                    if (!clparam.CooperationKind.Equals("05"))
                    {
                        //--送信確認画面HTMLの保存
                        S1CLCMLog.trace(className_, methodName, 0, "HTMLデータ取り出し");
                        // gamenHtml holds Base64 text; invalid Base64 throws and falls to the
                        // generic catch, which returns 0x501.
                        byte[] html = System.Convert.FromBase64String((String)confirm_res.shousaiJouhou["gamenHtml"]);
                        File.WriteAllBytes(tmpHtmlFile, html);
                        tmpFileList.Add(tmpHtmlFile);
                    }

                    // writeReceiveResultFile wraps its failures in S1CLOCException, so they reach
                    // the catch below and return 0x501.
                    writeReceiveResultFile(secret_key, receive_result_path, confirm_res.ResponseDoc);
                }
                catch (S1CLOAException e)
                {
                    errorCode = "S1CLM0015E";
                    errorMessage = (string)setting[errorCode];
                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x501, errorCode, errorMessage);
                    DispErrorMsg(selected_url, errorCode, errorMessage);
                    S1CLCMLog.error(className_, methodName, 41, errorCode, errorMessage);
                    S1CLCMLog.error(className_, methodName, 41, e.Code, e.ToString());
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x501;
                }
                catch (S1CLOCException e)
                {
                    // For this exception type the message is looked up in settings by its code
                    // instead of using the exception's text.
                    errorCode = e.Code;
                    errorMessage = (string)setting[errorCode];
                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x501, errorCode, errorMessage);
                    DispErrorMsg(selected_url, errorCode, errorMessage);
                    S1CLCMLog.error(className_, methodName, 41, errorCode, errorMessage);
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x501;
                }
                catch (System.Exception e)
                {
                    errorCode = "S1CLM0015E";
                    errorMessage = (string)setting[errorCode];
                    S1CLCMLog.error(className_, methodName, 42, errorCode, errorMessage);
                    S1CLCMLog.error(className_, methodName, 42, errorCode, e.ToString());
                    writeErrorInfoFile(clparam.ErrorInfoFile, 0x501, errorCode, errorMessage);
                    DispErrorMsg(selected_url, errorCode, errorMessage);
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return 0x501;
                }

                //--結果コードの取得
                try
                {
                    // The server's code is read as hexadecimal: "1000" becomes 4096, the success
                    // value, while "0" becomes 0 and later deletes the result file; a value that
                    // does not parse returns -1.
                    resultCode = Convert.ToInt32(confirm_res.errorCode, 16);
                }
                catch (System.Exception e)
                {
                    errorCode = "S1CLM0026E";
                    errorMessage = (string)setting[errorCode];
                    writeErrorInfoFile(clparam.ErrorInfoFile, -1, errorCode, errorMessage);
                    DispErrorMsg(selected_url, errorCode, errorMessage);
                    S1CLCMLog.error(className_, methodName, 43, errorCode, e.ToString());
                    FinishProcess(selected_url, in_SessionID, cookie, proxy);
                    return -1;
                }

                // 到達番号の取得
                toutatsu = confirm_res.toutatuBangou;
                // The arrival confirmation form runs for every kind except "05", which keeps the
                // arrival number and code from the confirm response.
                if (!clparam.CooperationKind.Equals("05"))
                {
                    S1CLOCArriveConfirmCtrl arrive_form = null;

                    S1CLCMLog.trace(className_, methodName, 0, "送信確認結果画面制御呼び出し");
                    try
                    {
                        // The constructor can throw S1CLOCException; the session is then ended
                        // first and the run returns 0x801.
                        arrive_form = new S1CLOCArriveConfirmCtrl(clparam.CooperationKind, tmp_folder, tmpHtmlFile);
                        arrive_form.FormBorderStyle = FormBorderStyle.SizableToolWindow;
                        arrive_form.ServletUrl = selected_url;
                        arrive_form.Proxy = proxy;
                        arrive_form.SessionID = in_SessionID;
                        arrive_form.CookieCollection = cookie;
                        arrive_form.Skip = setting.ArriveConfirmCtrl_Skip_Confirm;
                    }
                    catch (S1CLOCException e)
                    {
                        FinishProcess(selected_url, in_SessionID, cookie, proxy);

                        errorCode = e.Code;
                        errorMessage = (string)setting[errorCode];
                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x801, errorCode, errorMessage);
                        S1CLCMLog.trace(className_, methodName, 0, "送信確認結果画面制御 内部エラー");
                        DispErrorMsg(selected_url, errorCode, errorMessage);
                        return 0x801;
                    }

                    DialogResult result_arrive;
                    // Silent mode runs the form's logic without showing it, so its result is
                    // handled the same way.
                    if (IsSilentMode)
                    {
                        result_arrive = arrive_form.withoutShowDialog();
                    }
                    else
                    {
                        result_arrive = arrive_form.ShowDialog();
                    }
                    if (arrive_form.CookieCollection != null)
                    {
                        cookie = arrive_form.CookieCollection;
                    }
                    // Abort returns 0x802, OK continues, No returns 0x2D after ending the session,
                    // and any other result returns 0x801.
                    if (result_arrive == System.Windows.Forms.DialogResult.Abort)
                    {
                        errorCode = arrive_form.ErrorCode;
                        errorMessage = arrive_form.ErrorMessage;
                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x802, errorCode, errorMessage);
                        S1CLCMLog.trace(className_, methodName, 0, "送信確認結果画面制御 サーバエラー");
                        return 0x802;
                    }
                    else if (result_arrive == System.Windows.Forms.DialogResult.OK)
                    {
                        // 無し
                    }
                    else if (result_arrive == System.Windows.Forms.DialogResult.No)
                    {
                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x2D);

                        S1CLCMLog.trace(className_, methodName, 0, "送信確認結果画面制御 処理中断");

                        FinishProcess(selected_url, in_SessionID, cookie, proxy);

                        return 0x2D;
                    }
                    else
                    {
                        errorCode = arrive_form.ErrorCode;
                        errorMessage = (string)setting[errorCode];

                        writeErrorInfoFile(clparam.ErrorInfoFile, 0x801, errorCode, errorMessage);

                        S1CLCMLog.trace(className_, methodName, 0, "送信確認結果画面制御 内部エラー");

                        FinishProcess(selected_url, in_SessionID, cookie, proxy);

                        return 0x801;
                    }

                    // A non-empty code from the form replaces both the result code and the arrival
                    // number, parsed as hexadecimal just like the response; an empty code keeps
                    // the confirm response's values.
                    if (!arrive_form.ErrorCode.Equals(String.Empty))
                    {
                        try
                        {
                            resultCode = Convert.ToInt32(arrive_form.ErrorCode, 16);
                        }
                        catch (System.Exception e)
                        {
                            errorCode = "S1CLM0026E";
                            errorMessage = (string)setting[errorCode];
                            S1CLCMLog.error(className_, methodName, 26, errorCode, e.ToString());
                            FinishProcess(selected_url, in_SessionID, cookie, proxy);
                            writeErrorInfoFile(clparam.ErrorInfoFile, -1, errorCode, errorMessage);
                            DispErrorMsg(selected_url, errorCode, errorMessage);
                            return -1;
                        }
                        toutatsu = arrive_form.ToutatsuBangou;
                    }

                    arrive_form.Dispose();
                }

                // Only 0x1000 writes the result file; any other code deletes it, and a failed
                // delete is only traced.
                if (resultCode == 0x1000)
                {
                    // 処理結果ファイル出力
                    try
                    {
                        String[] text = { toutatsu };
                        // WriteAllLines writes the single arrival number followed by a line break
                        // and overwrites any existing file.
                        File.WriteAllLines(clparam.ResultFilePath, text);
                    }
                    catch (System.Exception e)
                    {
                        errorCode = "S1CLM0025E";
                        errorMessage = (string)setting[errorCode];
                        DispErrorMsg(selected_url, errorCode, errorMessage);
                        S1CLCMLog.error(className_, methodName, 44, errorCode, e.ToString());
                        FinishProcess(selected_url, in_SessionID, cookie, proxy);

                        writeErrorInfoFile(clparam.ErrorInfoFile, -1, errorCode, errorMessage);

                        return -1;
                    }
                }
                else
                {
                    try
                    {
                        File.Delete(clparam.ResultFilePath);
                    }
                    catch (System.Exception e)
                    {
                        S1CLCMLog.trace(className_, methodName, 45, "処理結果出力ファイルが削除できませんでした。");
                        S1CLCMLog.trace(className_, methodName, 45, e.ToString());
                    }
                }

                // The final code is written without error details, for the success code and for
                // other codes alike.
                writeErrorInfoFile(clparam.ErrorInfoFile, resultCode);

                S1CLCMLog.trace(className_, methodName, 0, "処理終了画面制御の呼び出し");
                if (!IsSilentMode)
                {
                    MessageBox.Show("URL　" + selected_url + "\n\n" + setting.Exit_Msg,
                        setting.MainCtrl_Title, MessageBoxButtons.OK, MessageBoxIcon.Information);
                }

                // Reaching this line is the only way besides the two user cancels that
                // proceed_end_process becomes true.
                proceed_end_process = true;

                return resultCode;
            }
            catch (System.Exception e)
            {
                //--電子申請システム共通の処理
                if (e.GetType().Equals(typeof(S1CLOCException)))
                {
                    // The type checks compare exact types, so subclasses of either exception fall
                    // to the last branch; the message texts come from Properties.Settings.Default
                    // because the local setting variable is not in scope here.
                    errorCode = ((S1CLOCException)e).Code;
                    errorMessage = e.Message;
                    S1CLCMLog.error(className_, methodName, 28, errorCode, errorMessage);
                    DispErrorMsg(selected_url, errorCode, errorMessage);
                }
                else if (e.GetType().Equals(typeof(S1CLOAException)))
                {
                    errorCode = "S1CLM0992E";
                    errorMessage = (string)Properties.Settings.Default[errorCode];
                    S1CLCMLog.error(className_, methodName, 29, errorCode, e.ToString());
                    DispErrorMsg(selected_url, errorCode, errorMessage);
                }
                else
                {
                    errorCode = "S1CLM0992E";
                    errorMessage = (string)Properties.Settings.Default[errorCode];
                    S1CLCMLog.error(className_, methodName, 30, errorCode, e.ToString());
                    DispErrorMsg(selected_url, errorCode, errorMessage);
                }

                // clparam is null when the failure happened before the parser was built, and then
                // no error-info file can be written.
                if (clparam != null)
                {
                    writeErrorInfoFile(clparam.ErrorInfoFile, -1, errorCode, errorMessage);
                }

                // FinishProcess runs here even when no session was opened, with whatever URL and
                // session ID were known.
                FinishProcess(selected_url, in_SessionID, cookie, proxy);

                return -1;
            }
            finally
            {
                //--一時ファイルを破棄します。
                int max = tmpFileList.Count;
                // Null and empty entries are skipped, and a failed delete is logged without
                // stopping the loop.
                for (int idx = 0; idx < max; idx++)
                {
                    if (tmpFileList[idx] != null)
                    {
                        if (!string.Empty.Equals((String)tmpFileList[idx]))
                        {
                            try
                            {
                                File.Delete((String)tmpFileList[idx]);
                            }
                            catch (System.Exception e)
                            {
                                S1CLCMLog.error(className_, methodName, 31, null, e.Message);
                            }
                        }
                    }
                }

                //--ツール実行結果ファイル出力
                writeToolResultFile(secret_key, tool_result_path, user_id, password, login_success);

                // The tool result file is written just before this in every outcome;
                // writeToolResultFile logs its own errors and lets none escape, so the code
                // returned by the try block stands.
                S1CLCMLog.trace(className_, methodName, 0, "EXIT");

                // Log and WebView2 cleanup happens only after a normal end or a cancel at the URL
                // or proxy dialog.
                if (proceed_end_process)
                {
                    String log_file_path = S1CLCMLog.Path;
                    try
                    {
                        if (!string.IsNullOrEmpty(log_file_path))
                        {
                            try
                            {
                                // Only the value "1" deletes the log when the key can be read.
                                if (settings[KEY_LOG_DELETE].Equals("1"))
                                {
                                    File.Delete(log_file_path);
                                }
                            }
                            catch (System.Exception)
                            {
                                // If reading the key throws, including when settings is null, the
                                // log is deleted anyway; a failure of that delete is swallowed by
                                // the outer catch.
                                File.Delete(log_file_path);
                            }
                        }
                    }
                    catch (System.Exception)
                    {
                    }
                    //WebView2のユーザーデータフォルダーの削除（普段は使用しないデータのため、終了時に削除する形）
                    DirectoryInfo directory = new DirectoryInfo(Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Application.ProductName), @"kaigo\EBWebView"));
                    // The folder is <ApplicationData>\ProductName\kaigo\EBWebView, without
                    // app_folder; any failure, including a missing folder, is only traced.
                    try
                    {
                        //読み取り専用がある場合は削除に失敗する為、すべてを通常属性に変更する
                        foreach (FileSystemInfo fso in directory.GetFileSystemInfos("*", SearchOption.AllDirectories))
                        {
                            // Directories keep only the Directory attribute and files get Normal,
                            // which must stand alone, so no read-only flag stays set.
                            if ((fso.Attributes & FileAttributes.Directory) == FileAttributes.Directory)
                            {
                                fso.Attributes = FileAttributes.Directory;
                            }
                            else
                            {
                                fso.Attributes = FileAttributes.Normal;
                            }
                        }
                        directory.Delete(true);   //子フォルダ、ファイルもろとも削除
                    }
                    catch (System.Exception e)
                    {
                        S1CLCMLog.trace(className_, methodName, 46, "WebView2ユーザーデータフォルダーの削除に失敗しました。");
                        S1CLCMLog.trace(className_, methodName, 46, e.StackTrace);
                    }
                }
            }
        }

        /// <summary>
        /// FinishProcess
        /// </summary>
        /// <param name="url">url</param>
        /// <param name="sessionId">sessionId</param>
        /// <param name="cookieCollection">cookie</param>
        /// <param name="proxy">proxy</param>
        private static void FinishProcess(String url, String sessionId, CookieCollection cookieCollection, WebProxy proxy)
        {
            // Sends the end request for the given session and reports its outcome; Main calls it
            // on most exits after the procedure-info request, and the cookies it receives are not
            // passed back to Main.
            string methodName = "FinishProcess";

            S1CLOAEndReq end_req = null;
            S1CLOAResponseData end_res = null;

            S1CLCMLog.trace(className_, methodName, 0, "ENTER");
            try
            {
                // A new request object is built on every call, with the same timeout setting as
                // Main's requests.
                end_req = new S1CLOAEndReq();
                end_req.TimeOut = Properties.Settings.Default.WebRequest_TimeOut;
                end_req.ServletURL = url;
                end_req.Proxy = proxy;
                end_req.SessionID = sessionId;
                end_req.CookieCollection = cookieCollection;

                // The request goes to the same URL and proxy as the session it ends.
                end_res = end_req.request();

                if (end_req.CookieCollection != null)
                {
                    //クッキーコレクション退避
                    cookieCollection = end_req.CookieCollection;
                }

                // A warning shows the Yes/No dialog and either answer ends the method; an E or S
                // code shows the server's error and returns early, which skips the EXIT trace.
                if (end_res.kekkaCode.EndsWith("W"))
                {
                    S1CLCMLog.trace(className_, methodName, 0, "終了処理　警告コード");
                    if (DispWarningMsg(url, end_res.kekkaCode, (String)end_res.shousaiJouhou["message"]) == System.Windows.Forms.DialogResult.No)
                    {
                        S1CLCMLog.trace(className_, methodName, 0, "終了処理 処理中断");
                        return;
                    }
                }
                else if (end_res.kekkaCode.EndsWith("E") ||
                    end_res.kekkaCode.EndsWith("S"))
                {
                    // The error is shown to the user and logged with the server's own code.
                    DispErrorMsg(url, end_res.kekkaCode, (String)end_res.shousaiJouhou["message"]);
                    S1CLCMLog.error(className_, methodName, 25, end_res.kekkaCode, (String)end_res.shousaiJouhou["message"]);
                    return;
                }
            }
            catch (S1CLOAException e)
            {
                // Only S1CLOAException is caught; any other exception goes on to the caller.
                String errorCode = null;
                String errorMessage = null;
                errorCode = "S1CLM0019E";
                errorMessage = (string)Properties.Settings.Default[errorCode];
                DispErrorMsg(url, errorCode, errorMessage);
                S1CLCMLog.error(className_, methodName, 1, e.Code, e.StackTrace);
            }

            S1CLCMLog.trace(className_, methodName, 0, "EXIT");
        }

        /// <summary>
        /// エラーメッセージ表示
        /// </summary>
        /// <param name="url">サーバURL</param>
        /// <param name="errCode">エラーコード</param>
        /// <param name="errMsg">エラーメッセージ</param>
        private static void DispErrorMsg(String url, String errCode, String errMsg)
        {
            // Silent mode suppresses every error dialog; the caller is expected to have written
            // the error-info file already.
            if (IsSilentMode)
            {
                return;
            }

            // エラーメッセージ表示処理
            MessageBox.Show("URL　" + url + "\n\nコード：" + errCode + "\n\n" + errMsg,
                Properties.Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>
        /// 警告メッセージ表示
        /// </summary>
        /// <param name="url">サーバURL</param>
        /// <param name="code">コード</param>
        /// <param name="warn">警告メッセージ</param>
        /// <returns>DialogResult</returns>
        private static System.Windows.Forms.DialogResult DispWarningMsg(String url, String code, String warn)
        {
            // Starts at No, so a silent run without ignore mode stops at every warning; ignore
            // mode turns that into Yes, and a shown dialog returns the user's answer instead.
            DialogResult result = DialogResult.No;
            if (IsIgnoreMode)
            {
                // 警告無視
                result = DialogResult.Yes;
            }

            // Example: silent with ignore returns Yes, silent alone returns No, and in visible
            // mode the Yes/No box decides whatever ignore mode says.
            if (!IsSilentMode)
            {
                // 警告表示処理
                result = MessageBox.Show("URL　" + url + "\n\nコード：" + code + "\n\n" + warn,
                    Properties.Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
            }

            return result;
        }

        #region 処理報メソッド
        /// <summary>
        /// writeToolResultFile
        /// </summary>
        /// <param name="key">S1CLOASecretKey</param>
        /// <param name="filepath">filepath</param>
        /// <param name="userid">userid</param>
        /// <param name="password">password</param>
        /// <param name="loginSuccess">loginSuccess</param>
        private static void writeToolResultFile(S1CLOASecretKey key, string filepath, string userid, string password, Boolean loginSuccess)
        {
            // Called from Main's finally block on every outcome, so it must not throw.
            string methodName = "writeToolResultFile";
            S1CLCMLog.trace(className_, methodName, 0, "ENTER");
            // Nothing is written without both a path and a key; a run that failed before the login
            // file was read therefore leaves no file.
            if (string.IsNullOrEmpty(filepath) || key == null)
            {
                S1CLCMLog.trace(className_, methodName, 4, "EXIT");
                return;
            }
            try
            {
                // The document has one root element holding user ID, password and
                // last-communication-time elements, always all three.
                System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                System.Xml.XmlNode root = doc.CreateElement("ログイン情報");
                System.Xml.XmlNode node2 = doc.CreateElement("ユーザID");
                System.Xml.XmlNode node3 = doc.CreateElement("パスワード");
                System.Xml.XmlNode node4 = doc.CreateElement("ログイン後最終通信日時");
                node2.InnerText = userid;
                node3.InnerText = password;

                // The timestamp is local time as fourteen digits, year through second, and is
                // written only after a successful login; otherwise its element stays empty.
                if (loginSuccess)
                {
                    DateTime dt = DateTime.Now;
                    string date = dt.ToString("yyyyMMddHHmmss");
                    node4.InnerText = date;
                }
                // The declaration is appended before the root so it comes first in the document.
                System.Xml.XmlDeclaration xd = doc.CreateXmlDeclaration("1.0", "utf-8", null);
                doc.AppendChild(xd);
                root.AppendChild(node2);
                root.AppendChild(node3);
                root.AppendChild(node4);
                doc.AppendChild(root);

                // The whole document is encrypted with the run's secret key and written to the
                // given path.
                S1CLOACipher cipher = new S1CLOACipher();
                cipher.encryptFile(key, filepath, doc);
            }
            catch (S1CLOAException e)
            {
                // Every failure is only logged here; none is rethrown.
                S1CLCMLog.error(className_, methodName, 1, e.Code, e.Message);
            }
            catch (S1CLOCException e)
            {
                S1CLCMLog.error(className_, methodName, 2, e.Code, e.Message);
            }
            catch (System.Exception e)
            {
                var errorCode = "S1CLM0992E";
                var errorMessage = (string)Properties.Settings.Default[errorCode];
                S1CLCMLog.error(className_, methodName, 3, errorCode, errorMessage);
                S1CLCMLog.error(className_, methodName, 3, errorCode, e.ToString());
            }
            S1CLCMLog.trace(className_, methodName, 0, "EXIT");
        }

        /// <summary>
        /// writeReceiveResultFile
        /// </summary>
        /// <param name="key">S1CLOASecretKey</param>
        /// <param name="filepath">filepath</param>
        /// <param name="document">document</param>
        private static void writeReceiveResultFile(S1CLOASecretKey key, string filepath, System.Xml.XmlDocument document)
        {
            string methodName = "writeReceiveResultFile";
            S1CLCMLog.trace(className_, methodName, 0, "ENTER");
            // Only the path is checked here, not the key.
            if (string.IsNullOrEmpty(filepath))
            {
                S1CLCMLog.trace(className_, methodName, 4, "EXIT");
                return;
            }
            try
            {
                S1CLOACipher cipher = new S1CLOACipher();
                // The server's confirmation response document is stored encrypted with the same
                // key as the tool result file.
                cipher.encryptFile(key, filepath, document);
            }
            catch (S1CLOAException e)
            {
                S1CLCMLog.error(className_, methodName, 1, e.Code, e.Message);
                // Failures are rethrown as S1CLOCException so Main's handler for that type returns
                // 0x501; the EXIT trace below runs only on success.
                throw new S1CLOCException(e.Code.ToString(), e.Message);
            }
            catch (S1CLOCException e)
            {
                S1CLCMLog.error(className_, methodName, 2, e.Code, e.Message);
                throw;
            }
            catch (System.Exception e)
            {
                var errorCode = "S1CLM0992E";
                var errorMessage = (string)Properties.Settings.Default[errorCode];
                S1CLCMLog.error(className_, methodName, 3, errorCode, errorMessage);
                S1CLCMLog.error(className_, methodName, 3, errorCode, e.ToString());
                // Unexpected failures become S1CLOCException with code S1CLM0992E, and Main then
                // looks up the message text by that code.
                throw new S1CLOCException(errorCode, errorMessage);
            }
            S1CLCMLog.trace(className_, methodName, 0, "EXIT");
        }

        /// <summary>
        /// writeErrorInfoFile
        /// </summary>
        /// <param name="filepath">filepath</param>
        /// <param name="exitCode">exitCode</param>
        /// <param name="errorId">errorId</param>
        /// <param name="errorMsg">errorMsg</param>
        private static void writeErrorInfoFile(string filepath, int exitCode, string errorId = null, string errorMsg = null)
        {
            string methodName = "writeErrorInfoFile";
            S1CLCMLog.trace(className_, methodName, 0, "ENTER");

            // Example: exit code 0x101 logs "exitCode=0x0101", and -1 logs "exitCode=0xFFFFFFFF",
            // since X4 only sets a minimum width.
            string exitCodeStr = string.Format("exitCode=0x{0:X4}", exitCode);
            S1CLCMLog.info(className_, methodName, 0, exitCodeStr);

            // The exit code is logged even when no file path is known.
            if (string.IsNullOrEmpty(filepath))
            {
                S1CLCMLog.trace(className_, methodName, 1, "EXIT. (filepath is null or empty.)");
                return;
            }

            try
            {
                System.Xml.XmlDocument doc = new System.Xml.XmlDocument();

                System.Xml.XmlNode root = doc.CreateElement("エラー情報");
                System.Xml.XmlNode node2 = doc.CreateElement("処理結果");
                System.Xml.XmlNode node4 = doc.CreateElement("エラーID");
                System.Xml.XmlNode node5 = doc.CreateElement("エラーメッセージ");
                // The file holds the code as eight lowercase hex digits: 0x1000 becomes "00001000"
                // and -1 becomes "ffffffff".
                node2.InnerText = exitCode.ToString("x8");

                // A null or empty error ID or message gives an empty element, so the file always
                // has the same three children.
                if (!string.IsNullOrEmpty(errorId))
                {
                    node4.InnerText = errorId;
                }
                else
                {
                    node4.InnerText = "";
                }

                if (!string.IsNullOrEmpty(errorMsg))
                {
                    node5.InnerText = errorMsg;
                }
                else
                {
                    node5.InnerText = "";
                }

                // XML宣言と改行・インデントを付加する
                System.Xml.XmlDeclaration declarationNode = doc.CreateXmlDeclaration("1.0", "utf-8", null);

                // The whitespace nodes build the layout by hand: declaration, line break, root,
                // each child on its own line indented four spaces, then the closing tag on its own
                // line.
                System.Xml.XmlSignificantWhitespace line = doc.CreateSignificantWhitespace("\r\n");

                doc.AppendChild(declarationNode);
                doc.AppendChild(line);
                doc.AppendChild(root);

                System.Xml.XmlSignificantWhitespace line2 = doc.CreateSignificantWhitespace("\r\n    ");
                root.AppendChild(line2);
                root.AppendChild(node2);

                System.Xml.XmlSignificantWhitespace line3 = doc.CreateSignificantWhitespace("\r\n    ");
                root.AppendChild(line3);
                root.AppendChild(node4);

                System.Xml.XmlSignificantWhitespace line4 = doc.CreateSignificantWhitespace("\r\n    ");
                root.AppendChild(line4);
                root.AppendChild(node5);

                System.Xml.XmlSignificantWhitespace line5 = doc.CreateSignificantWhitespace("\r\n");
                root.AppendChild(line5);

                // PreserveWhitespace makes Save keep exactly these whitespace nodes instead of
                // reformatting; Save overwrites any existing file.
                doc.PreserveWhitespace = true;
                doc.Save(filepath);
            }
            catch (System.Exception e)
            {
                // A failed write shows S1CLM0032E unless silent and is not rethrown, so the caller
                // goes on with its return.
                var errorCode = "S1CLM0032E";
                var errorMessage = (string)Properties.Settings.Default[errorCode];
                S1CLCMLog.error(className_, methodName, 1, errorCode, e.ToString());
                S1CLCMLog.error(className_, methodName, 1, errorCode, errorMessage);
                DispErrorMsg("", errorCode, errorMessage);
            }

            S1CLCMLog.trace(className_, methodName, 0, "EXIT\n");
        }

        // パスの各要素にファイル名として利用不可の文字が含まれているかを調べる
        // 含まれている場合は false、含まれていない場合は true
        public static bool checkPathName(String in_path)
        {
            // Example: "x\y" checks "y", then "x", then stops at the empty name and returns true;
            // "x\a|b" returns false at "a|b" because '|' is not allowed in file names; a null or
            // empty path returns true.
            char[] invalid_file_name_chars = Path.GetInvalidFileNameChars();
            string check_path = in_path;
            string tmp_name = Path.GetFileName(check_path);
            // The loop walks from the last element towards the root and stops when GetFileName
            // returns an empty name, such as for a drive root.
            while (!string.IsNullOrEmpty(tmp_name))
            {
                if (tmp_name.IndexOfAny(invalid_file_name_chars) >= 0)
                {
                    return false;
                }
                // Removing the last element moves the check one level up.
                check_path = Path.GetDirectoryName(check_path);
                tmp_name = Path.GetFileName(check_path);
            }
            return true;
        }

        /// <summary>
        /// traceModuleVersionInfo
        /// </summary>
        public static void traceModuleVersionInfo()
        {
            string methodName = "traceModuleVersionInfo";
            S1CLCMLog.trace(className_, methodName, 0, "ENTER");

            // Every module is looked up in the executable's own folder.
            string exe_file = Application.ExecutablePath;
            string folder = Path.GetDirectoryName(exe_file);
            string name = Path.GetFileName(exe_file);

            // The list holds the executable itself followed by nine library files, ten entries in
            // all.
            string[] list = new string[] {
                name            ,
                "S1CLCommon.dll"        ,
                "S1CLOfficeAPI.dll"     ,
                "eSigAssist.dll"        ,
                "ESigCrypto.dll"        ,
                "ESigGetCert.dll"       ,
                "eSiglib.dll"           ,
                "ESigPKCS7Signature.dll",
                "ESigVerifyCert.dll"    ,
                "ESigXmlSign.dll"
            };

            foreach (string item in list)
            {
                // GetVersionInfo throws for a missing file, which ends the loop early and reaches
                // the catch around the call in Main.
                System.Diagnostics.FileVersionInfo fvi = System.Diagnostics.FileVersionInfo.GetVersionInfo(Path.Combine(folder, item));
                S1CLCMLog.trace(className_, methodName, 0, string.Format("{0} FileVersion:{1}", item, fvi.FileVersion));
            }

            S1CLCMLog.trace(className_, methodName, 0, "EXIT");
        }
        #endregion
    }
}
