/*
 * Runs a desktop client that gets an encrypted PKCS#7 (CMS enveloped) package, checks that one of
 * its recipients matches a certificate on this machine, decrypts it, and unpacks the decrypted zip
 * into a chosen folder. Main first sets up logging and the proxy-authentication flag from
 * S1CLCMSettings, then parses the command line into the static param. The Disp* helpers read param
 * for silent and ignore modes, so param must be set before any of them run. The package comes from
 * one of three routes: a file named on the command line, a file named in the parameters or picked
 * in a dialog, or a download keyed by a session id. All three routes join at CONTINUE_PROC, and
 * each outcome is reported as a process exit code and, when a path is given, as a small XML result
 * file.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Windows.Forms;
using System.Diagnostics;
using System.Reflection;
using System.Xml;
using System.Net;
using com.pelvitia.mc.s1.cl.Properties;

namespace com.pelvitia.mc.s1.cl {
    /// <summary>
    /// Holds the entry point and its helpers as static members, sharing className for log tags and
    /// param for the parsed command line, which the message helpers read.
    /// </summary>
    static class S1CLODProgram {
        /// <summary>
        /// Key of the session id in the dictionary returned by GetParameters; a missing or null
        /// value ends the run with exit code 6.
        /// </summary>
        private const String SESSIONID = "sid";
        /// <summary>
        /// Key of the optional post parameter; a missing entry leaves it null and the download is
        /// still attempted.
        /// </summary>
        private const String POSTPARAM = "postparam";
        /// <summary>
        /// Only a value that parses to the integer 1 turns proxy authentication on; any other
        /// number, a parse failure or a missing key turns it off.
        /// </summary>
        private const String KEY_PROXY_AUTH = "proxyAuth";  // Proxy認証有無キー
        /// <summary>
        /// The module version trace runs only when this setting equals the string "1" exactly.
        /// </summary>
        private const String KEY_MODULE_VERSIONINFO = "moduleVersionInfo";  // モジュールバージョン情報キー
        /// <summary>
        /// Checked only when cleanup runs; the log file is deleted when this equals "1" or cannot
        /// be read.
        /// </summary>
        private const String KEY_LOG_DELETE = "logFileDelete";  // ログファイル削除キー
        /// <summary>
        /// Used as the log tag by Main and traceModuleVersionInfo; getZipFileName, checkCert and
        /// writeErrorInfoFile compute their own local copy instead.
        /// </summary>
        private static String className = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name;
        /// <summary>
        /// Set in Main before any dialog helper can run, since DispErrorMsg, DispWarningMsgOk,
        /// DispInfoMsg and DispWarningMsgYesNo dereference it; reset to null in Main's finally
        /// block.
        /// </summary>
        internal static S1CLODParam param = null;

        /// <summary>
        /// Windows Forms common dialogs such as OpenFileDialog and FolderBrowserDialog need a
        /// single-threaded apartment, which this attribute gives the main thread.
        /// </summary>
        [STAThread]
        static int Main(String[] args) {

            // Called before any form or message box is created so that later dialogs use visual
            // styles.
            Application.EnableVisualStyles();

            String methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
            // Decides in the finally block whether the temporary zip and the log file are removed.
            bool cleanUpOnExit = false;
            String logFilePath = null;      // ログファイルパス。Zipしたものを保存する。
            String zipFilePath = null;      // 暗号化ファイルの解凍先フォルダに作るzipファイル
            String appnameFolder = null;    // app.configアクセス用ディレクトリ
            // Set here but acted on only after the command line is parsed, so the error can be
            // written to the result file named in the parameters.
            bool isReadAppConfErr = false;  // app.configフォルダ取得エラー

            // ---------- 初期化 ----------

            // appフォルダ指定(コンパイル時に必ず生成される)
            appnameFolder = Settings.Default.AppNameFolder;
            // checkPathName walks every component of the configured folder; if any contains a
            // character not allowed in file names, the folder is replaced by an empty string so
            // settings and the default log path fall back to the product folder alone.
            if (!checkPathName(appnameFolder)) {
                // app名設定不正
                isReadAppConfErr = true;
                appnameFolder = "";
            }

            // アプリの設定を取得する
            S1CLCMSettings appSet = new S1CLCMSettings(Application.ProductName, appnameFolder);

            // ログ出力の設定
            try {
                // ログファイルのフルパスを取得する
                if (!appSet.TryGetValue(S1CLCMSettings.KEY_LOG_FILE, out logFilePath) ||
                    String.IsNullOrEmpty(logFilePath)) {

                    // アプリのアプリケーションフォルダ内、にする
                    try {
                        // Default log path when none is configured: with product name P and folder
                        // F this yields ApplicationData\P\F\P_log.txt, or
                        // ApplicationData\P\P_log.txt when F is empty.
                        logFilePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Application.ProductName);
                        if (!String.IsNullOrEmpty(appnameFolder)) {
                            logFilePath = Path.Combine(logFilePath, appnameFolder);
                        } 
                        logFilePath = Path.Combine(logFilePath, Application.ProductName + "_log.txt");
                    } catch (Exception) {
                        // A failure while building the default path leaves the log path null, and
                        // that null is handed to S1CLCMLog as is.
                        logFilePath = null;
                    }
                }
                S1CLCMLog.Path = logFilePath;
                // Stays 0 when the level setting is missing or not an integer, because the parse
                // exception is swallowed.
                int logLevel = 0;
                try {
                    logLevel = Int32.Parse(appSet[S1CLCMSettings.KEY_LOG_LEVEL]);
                } catch (Exception) {
                }
                // Mapping from the configured number: 1 gives ERROR, 2 gives WARNING, 3 gives
                // INFO, while 0, 4 and every other value give TRACE.
                switch (logLevel) {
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
            } catch (Exception) {
                // 設定ファイル読めない/書かれていない のでログ出さない
                S1CLCMLog.Level = S1CLCMLog.LOG_LEVEL.NONE;
            }
            // First log line of the run; it is written only after the level is set, so a NONE
            // level from the catch above suppresses it.
            S1CLCMLog.trace(className, methodName, 0, "ENTER");

            // Proxy認証設定取得
            bool proxyAuthUse = false;
            const String INFO_PROXY_AUTH_YES = "Proxy認証必要";
            const String INFO_PROXY_AUTH_NO = "Proxy認証不要";
            const String INFO_PROXY_AUTH_NO_ERR = "Proxy認証不要(エラー発生)";
            try {
                // Int32.Parse accepts surrounding whitespace and leading zeros, so " 01" also
                // counts as 1; a missing key or a non-numeric value lands in the catch and leaves
                // authentication off.
                int proxyAuth = Int32.Parse(appSet[KEY_PROXY_AUTH]);
                if (proxyAuth == 1) {   // Proxy認証使用
                    S1CLCMLog.trace(className, methodName, 0, INFO_PROXY_AUTH_YES);
                    proxyAuthUse = true;
                } else {                // Proxy認証不使用
                    S1CLCMLog.trace(className, methodName, 0, INFO_PROXY_AUTH_NO);
                    proxyAuthUse = false;
                }
            } catch (Exception e) {      
                // エラーの場合は不使用
                S1CLCMLog.trace(className, methodName, 0, INFO_PROXY_AUTH_NO_ERR);
                // The exception text is logged only at trace level, so it is lost unless the log
                // level is TRACE.
                S1CLCMLog.trace(className, methodName, 0, e.ToString());
                proxyAuthUse = false;
            }

            // ---------- 初期化ここまで ----------
            int exitCode;
            // The do/while(false) runs exactly once; each break leaves the block through the
            // finally cleanup to the single return, and the goto jumps forward to CONTINUE_PROC
            // inside the same iteration.
            do {
                try {
                    S1CLCMLog.trace(className, methodName, 0,
                        "CommonAppDataPath=" + Application.CommonAppDataPath +
                              "\r\nExecutablePath=" + Application.ExecutablePath +
                        "\r\nLocalUserAppDataPath=" + Application.LocalUserAppDataPath +
                                 "\r\nProductName=" + Application.ProductName +
                              "\r\nProductVersion=" + Application.ProductVersion +
                                   "\r\nStartupPath=" + Application.StartupPath +
                               "\r\nUserAppDataPath=" + Application.UserAppDataPath +
                               "\r\n");
                    // モジュール情報ログ出力取得
                    try {
                        // An exception from the lookup, or from Equals on a null value, is treated
                        // as the key being absent and only logged.
                        if (appSet[KEY_MODULE_VERSIONINFO].Equals("1")) {
                            // モジュールバージョン情報ログ出力
                            traceModuleVersionInfo();
                        }
                    } catch (Exception) {
                        S1CLCMLog.trace(className, methodName, 0,
                            string.Format("{0} is not exist in app.conf.", KEY_MODULE_VERSIONINFO));
                    }
                    // インストール完了済みとするフラグを初期化
                    if (Settings.Default.install != 0) {
                        S1CLCMLog.trace(className, methodName, 0, "インストール中のため終了");
                        Settings.Default.install = 0;
                        Settings.Default.Save();
                        exitCode = 0;
                        break;
                    }

                    // コマンドライン引数をパースする
                    param = new S1CLODParam();
                    String paramFile = null;
                    try {
                        // Returns the path of an encrypted file when one is given directly; an
                        // S1CLODException here ends the run with exit code 2, or 5 for the
                        // parameter-setting code.
                        paramFile = param.checkCommandLineParam(args);
                    } catch (S1CLODException e) {
                        int ec = 2;
                        if (e.Code.Equals(S1CLODConstParams.MSG_CODE_PARAM_SETTING_ERROR)) {
                            // [S1CLM3025E]のときは、戻り値は5
                            ec = 5;
                        }
                        S1CLCMLog.error(className, methodName, 1, e.Code, e.Message);
                        // The result file is written before the modal message box, so it is
                        // already in place while the dialog waits.
                        writeErrorInfoFile(param.ErrorInfoFilePath, ec, e.Code, e.Message);
                        DispErrorMsg(e.Code, e.Message);
                        exitCode = ec;
                        break;
                    }

                    // Filled by whichever of the three routes runs; every route reaches
                    // CONTINUE_PROC with it set.
                    Byte[] pkcs7EncData = null;
                    S1CLODPKCS7 odProc = new S1CLODPKCS7();

                    // 暗号化済ファイルパスが指定されている場合、直ちに処理
                    if (!String.IsNullOrEmpty(paramFile)) {
                        try {
                            // The app.config folder error is reported only once there is work to do,
                            // so the result file and message can use the parsed parameters.
                            if (isReadAppConfErr) {
                                {// app.configの読み込みエラー
                                    String code = S1CLODConstParams.MSG_CODE_KCPS_READ_APP_CONF_ERROR;
                                    String msg = (String)Settings.Default[code];
                                    S1CLCMLog.error(className, methodName, 2, code, msg);
                                    const int ec = -1;
                                    writeErrorInfoFile(param.ErrorInfoFilePath, ec, code, msg);
                                    DispErrorMsg(code, msg);
                                    exitCode = ec;
                                    // This break sits inside the try, so it leaves the loop
                                    // directly and is not caught by the catch below.
                                    break;
                                }
                            }
                            // Any read failure, such as a missing file or denied access, is caught
                            // below and ends the run with exit code 4.
                            pkcs7EncData = File.ReadAllBytes(paramFile);
                            // Jumps past the parameter, proxy and download steps straight to
                            // certificate checking.
                            goto CONTINUE_PROC;
                        } catch (Exception e) {
                            String code = S1CLODConstParams.MSG_KCPS_FILE_ERROR;
                            String msg = (String)Settings.Default[code];
                            S1CLCMLog.error(className, methodName, 3, code, msg);
                            // The exception message goes only to the log; the user and the result
                            // file get the configured message for the code.
                            S1CLCMLog.error(className, methodName, 3, code, e.Message);
                            writeErrorInfoFile(param.ErrorInfoFilePath, 4, code, msg);
                            DispErrorMsg(code, msg);
                            exitCode = 4;
                            break;
                        }
                    }

                    // 署名通知書暗号化署名取得URLが置いてある場合のパターン
                    Dictionary<String, String> dicParam = null;
                    // GetParameters returns null when no download parameters are present, which
                    // selects the local-file route below; a non-null dictionary selects the
                    // download route.
                    try {
                        dicParam = param.GetParameters();
                        // Same configuration-folder check as on the first route, repeated here
                        // because a run without a command-line file never reaches that one.
                        if (isReadAppConfErr) {
                            {// app.configの読み込みエラー
                                String code = S1CLODConstParams.MSG_CODE_KCPS_READ_APP_CONF_ERROR;
                                String msg = (String)Settings.Default[code];
                                S1CLCMLog.error(className, methodName, 2, code, msg);
                                const int ec = -1;
                                writeErrorInfoFile(param.ErrorInfoFilePath, ec, code, msg);
                                DispErrorMsg(code, msg);
                                exitCode = ec;
                                break;
                            }
                        }
                    } catch (S1CLODException ex) {
                        int ec = 3;
                        String ecd = ex.Code;
                        String ermsg = ex.Message;
                        S1CLCMLog.error(className, methodName, 3, ecd, ermsg);
                        writeErrorInfoFile(param.ErrorInfoFilePath, ec, ecd, ermsg);
                        DispErrorMsg(ecd, ermsg);
                        exitCode = ec;
                        break;
                    }
                    // Second route: decrypt a local file named in the parameters, or one the user
                    // picks.
                    if (dicParam == null) {
                        // 押下されたファイルを使用して処理
                        // 暗号化通知書ファイルパスが指定されていない場合はダイアログで選択する
                        paramFile = param.EncryptedNotificationFilePath;
                        if (String.IsNullOrEmpty(paramFile)) {
                            S1CLCMLog.trace(className, methodName, 0, "暗号化通知書ファイル名が未設定です。");

                            // ファイルが指定されていない場合は、ファイル選択ダイアログを表示
                            OpenFileDialog openFileDialog = new OpenFileDialog();
                            openFileDialog.Filter = "KCPS File (*.kcps)|*.kcps";	//[拡張子.kcps]のみ開く
                            // Cancelling ends the run with exit code 257 and turns cleanup on, so
                            // the log may be deleted; choosing a file continues with that path.
                            if (openFileDialog.ShowDialog() == DialogResult.Cancel) {
                                cleanUpOnExit = true;
                                const int ec = 257;
                                // Only the exit code is written here, so the error ID and message
                                // elements of the result file stay empty.
                                writeErrorInfoFile(param.ErrorInfoFilePath, ec);
                                String code = S1CLODConstParams.MSG_CODE_NOTCHOSE_ENCRYPT_NOTIFY_PATH;
                                String msg = (String)Settings.Default[code];
                                S1CLCMLog.warn(className, methodName, 4, code, msg);
                                DispWarningMsgOk(code, msg);
                                exitCode = ec;
                                break;
                            } else {
                                //[選択した]ファイル名
                                paramFile = openFileDialog.FileName;
                                S1CLCMLog.trace(className, methodName, 0, "選択したファイル：" + paramFile);
                            }
                        }
                        try {
                            // The same file-read failure handling as the first route applies, also
                            // with exit code 4, but the full exception text is logged.
                            pkcs7EncData = File.ReadAllBytes(paramFile);
                            goto CONTINUE_PROC;
                        } catch (Exception e) {
                            int ec = 4;
                            String code = S1CLODConstParams.MSG_KCPS_FILE_ERROR;
                            String msg = (String)Settings.Default[code];
                            S1CLCMLog.error(className, methodName, 5, code, msg);
                            S1CLCMLog.error(className, methodName, 5, code, e.ToString());
                            writeErrorInfoFile(param.ErrorInfoFilePath, ec, code, msg);
                            DispErrorMsg(code, msg);
                            exitCode = ec;
                            break;
                        }
                    }

                    // PKCS#7バイナリ取得
                    String sessionId = null;
                    // The dictionary indexer throws KeyNotFoundException for a missing key;
                    // swallowing it leaves sessionId null, which is handled just below.
                    try {
                        sessionId = dicParam[SESSIONID];
                    } catch (Exception) {
                    }
                    if (sessionId == null) {
                        int ec = 6;
                        String ecd = S1CLODConstParams.MSG_CODE_PARAM_NO_SESSIONID;
                        String ermsg = (String)Settings.Default[ecd];
                        S1CLCMLog.error(className, methodName, 6, ecd, ermsg);
                        writeErrorInfoFile(param.ErrorInfoFilePath, ec, ecd, ermsg);
                        DispErrorMsg(ecd, ermsg);
                        exitCode = ec;
                        break;
                    }
                    String postparam = null;
                    // The post parameter is optional; a missing key leaves null, which is passed
                    // through to the download call.
                    try {
                        postparam = dicParam[POSTPARAM];
                    } catch (Exception) {
                    }
                    S1CLCMLog.trace(className, methodName, 0, "有効なコマンドライン引数" +
                                                            "\r\nSESSIONID=" + sessionId +
                                                            "\r\nPOSTPARAM=" + postparam);

                    // プロキシ情報取得
                    WebProxy proxy = null;
                    // The download address is the two fragments joined with no separator.
                    String queryUrl = S1CLODUrlFragment1.GetUrlFragment() + S1CLODUrlFragment2.GetUrlFragment();
                    try {
                        Uri url = new Uri(queryUrl);
                        // GetProxy returns the destination URI itself when no proxy applies, so
                        // equality with the request URI means the connection is direct.
                        Uri proxyUri = WebRequest.DefaultWebProxy.GetProxy(url);
                        if (proxyUri == url) {      //デフォルトのProxyが無い
                            S1CLCMLog.trace(className, methodName, 0, "Proxy URI = Server URI  Proxyを使用しない設定にします。");
                            // Clears the process-wide default proxy and leaves the local proxy
                            // null, so the download is handed no proxy.
                            WebRequest.DefaultWebProxy = null;
                            proxy = null;

                            //Proxy認証フラグがTrueの場合はFalseを設定する
                            if(proxyAuthUse) {
                                // Turning authentication off here is what keeps the authentication
                                // block below from reading the Address of a null proxy.
                                proxyAuthUse = false;
                                S1CLCMLog.trace(className, methodName, 0, 
                                    "Proxyを使用しないため、Proxy認証不要に変更します。");
                            }
                        } else {
                            S1CLCMLog.trace(className, methodName, 0, "Proxyを使用します。");
                            proxy = new WebProxy(proxyUri);
                        }
                    } catch (Exception e) {
                        int ec = 7;
                        String ecd = S1CLODConstParams.MSG_CODE_KCPS_CANT_INITIALIZE;
                        String ermsg = (String)Settings.Default[ecd];
                        S1CLCMLog.error(className, methodName, 7, ecd, ermsg);
                        S1CLCMLog.error(className, methodName, 7, ecd, e.Message);
                        writeErrorInfoFile(param.ErrorInfoFilePath, ec, ecd, ermsg);
                        DispErrorMsg(ecd, ermsg);
                        exitCode = ec;
                        break;
                    }

                    // Proxy認証画面呼び出し
                    if (proxyAuthUse) {
                        try {
                            // ProxyサーバURLを取得
                            String proxyServerUrl = proxy.Address.Host;

                            S1CLODProxyAuthCtrl proxyAuthCtrl = new S1CLODProxyAuthCtrl();
                            proxyAuthCtrl.ProxyServerUrl = proxyServerUrl;

                            // Proxy認証ダイアログボックスを表示
                            DialogResult showDialogResult = proxyAuthCtrl.ShowDialog();
                            if (showDialogResult == DialogResult.OK) {
                                // 認証ボタン押下時は認証情報を取得
                                // 入力値取得
                                String userID = proxyAuthCtrl.UserID;
                                String password = proxyAuthCtrl.Password;

                                // 認証情報を設定
                                proxy.Credentials = new NetworkCredential(userID, password);

                                S1CLCMLog.trace(className, methodName, 0, 
                                    "Proxy認証画面で[認証]ボタンをクリック。");
                            } else if (showDialogResult == DialogResult.Cancel) {
                                // キャンセルボタン押下時は処理終了
                                S1CLCMLog.trace(className, methodName, 0, 
                                    "Proxy認証画面で[キャンセル]ボタンをクリック。");
                                int ec = 259;
                                writeErrorInfoFile(param.ErrorInfoFilePath, ec);
                                exitCode = ec;
                                break;
                            }
                        } catch (Exception e) {
                            int ec = 7;
                            String ecd = S1CLODConstParams.MSG_CODE_KCPS_CANT_INITIALIZE;
                            String ermsg = (String)Settings.Default[ecd];
                            S1CLCMLog.error(className, methodName, 8, ecd, ermsg);
                            S1CLCMLog.error(className, methodName, 8, ecd, e.Message);
                            writeErrorInfoFile(param.ErrorInfoFilePath, ec, ecd, ermsg);
                            DispErrorMsg(ecd, ermsg);
                            exitCode = ec;
                            break;
                        }
                    }
                        
                    // A null proxy here means the direct connection chosen above.
                    odProc.Proxy = proxy;
                    try {
                        pkcs7EncData = null;
                        // An S1CLODException from the download gives exit code 8 with the
                        // exception's own code and message; other exception types reach the outer
                        // catch.
                        pkcs7EncData = odProc.GetPKCS7File(queryUrl, sessionId, postparam);
                    } catch (S1CLODException ex) {
                        int ec = 8;
                        String ecd = ex.Code;
                        String ermsg = ex.Message;
                        S1CLCMLog.error(className, methodName, 9, ecd, ex.Message);
                        writeErrorInfoFile(param.ErrorInfoFilePath, ec, ecd, ermsg);
                        DispErrorMsg(ecd, ermsg);
                        exitCode = ec;
                        break;
                    }

                // All three routes meet here with the encrypted bytes in pkcs7EncData.
                CONTINUE_PROC:

                    try {
                        // Runs before decryption so that a package with no recipient matching a
                        // local certificate is rejected with its own code and exit code 33.
                        checkCert(pkcs7EncData);
                    } catch (S1CLODException ex) {
                        int ec = 33;
                        String ecd = ex.Code;
                        // The displayed text is looked up from settings by the exception code
                        // rather than taken from the exception message.
                        String ermsg = (String)Settings.Default[ecd];
                        S1CLCMLog.error(className, methodName, 10, ecd, ermsg);
                        writeErrorInfoFile(param.ErrorInfoFilePath, ec, ecd, ermsg);
                        DispErrorMsg(ecd, ermsg);
                        exitCode = ec;
                        break;
                    }

                    // PKCS#7データ復号化処理
                    Byte[] cmsBin = null;
                    try {
                        // The array is passed by ref, so the method can replace or clear the
                        // caller's copy; the invalid-certificate code maps to exit 34, the
                        // unknown-error code to -1, and any other code to 33.
                        cmsBin = odProc.DecryptionPKCS7(ref pkcs7EncData);
                    } catch (S1CLODException ex) {
                        int ec = 33;
                        if (ex.Code.Equals(S1CLODConstParams.MSG_CODE_KCPS_INVALID_CERT)) {
                            ec = 34;
                        } else if (ex.Code.Equals(S1CLODConstParams.MSG_CODE_KCPS_UNKNOWN_ERROR)) {
                            ec = -1;
                        }
                        String ecd = ex.Code;
                        String ermsg = (String)Settings.Default[ecd];
                        S1CLCMLog.error(className, methodName, 11, ecd, ermsg);
                        writeErrorInfoFile(param.ErrorInfoFilePath, ec, ecd, ermsg);
                        DispErrorMsg(ecd, ermsg);
                        exitCode = ec;
                        break;
                    }

                    // 解凍先ディレクトリ指定
                    String expandDir = null;
                    bool isDecryptFileFolderOK = false;
                    // A folder given in the parameters is used if it exists or can be created;
                    // otherwise the folder dialog below asks the user.
                    if (!String.IsNullOrEmpty(param.DecryptFileFolder)) {
                        // デフォルト解凍先フォルダがある場合
                        // フォルダが無ければ作成する
                        String declaredExpandDir = param.DecryptFileFolder;
                        if (!Directory.Exists(declaredExpandDir)) {
                            try {
                                Directory.CreateDirectory(declaredExpandDir);
                                S1CLCMLog.info(className, methodName, 0,
                                    "フォルダを作成しました。\r\n" + declaredExpandDir);
                                isDecryptFileFolderOK = true;
                                expandDir = declaredExpandDir;
                            } catch (Exception e) {
                                String code = S1CLODConstParams.MSG_CODE_FOLDER_CREATE_ERROR;
                                String msg = (String)Settings.Default[code];
                                S1CLCMLog.error(className, methodName, 12, code, msg);
                                S1CLCMLog.error(className, methodName, 12, code, e.ToString());
                                // A creation failure shows the error but does not end the run;
                                // isDecryptFileFolderOK stays false, so the folder dialog is
                                // offered next.
                                DispErrorMsg(code, msg);
                            }
                        } else {
                            isDecryptFileFolderOK = true;
                            expandDir = declaredExpandDir;
                        }
                    }
                    
                    if (!isDecryptFileFolderOK) {
                        // パラメータが未指定 または フォルダ生成エラー の場合
                        FolderBrowserDialog fd = new FolderBrowserDialog();
                        // Starts the dialog in the folder chosen on a previous run, when one has
                        // been saved.
                        String lastPath = Settings.Default.LastFolder;
                        if (lastPath.Length > 0)
                            fd.SelectedPath = lastPath;
                        fd.Description = Settings.Default.FolderBrowserDescription;
                        // Cancelling ends the run with exit code 258 and turns cleanup on; here
                        // the warning is shown before the result file is written.
                        if (fd.ShowDialog() == DialogResult.Cancel) {
                            cleanUpOnExit = true;

                            int ec = 258;
                            String code = S1CLODConstParams.MSG_CODE_NOTCHOSEN_URA_FLDR;
                            String msg = (String)Settings.Default[code];
                            S1CLCMLog.warn(className, methodName, 13, code, msg);
                            DispWarningMsgOk(code, msg);
                            writeErrorInfoFile(param.ErrorInfoFilePath, ec);
                            exitCode = ec;
                            break;
                        }
                        expandDir = fd.SelectedPath;
                        // Saved right away so the next run's dialog opens in this folder.
                        Settings.Default.LastFolder = expandDir;
                        Settings.Default.Save();
                    }

                    try {
                        // The file goes to the user's temp folder under a name built from the
                        // current local time to the second; File.WriteAllBytes replaces any file
                        // already at that path.
                        zipFilePath = Path.Combine(Path.GetTempPath(), getZipFileName());
                        // 中身をZIPにして保存
                        File.WriteAllBytes(zipFilePath, cmsBin);
                    } catch (Exception e) {
                        int ec = 35;
                        String code = S1CLODConstParams.MSG_CODE_CMSFILE_WRITE_ERROR;
                        String msg = (String)Settings.Default[code];
                        S1CLCMLog.error(className, methodName, 14, code, msg);
                        S1CLCMLog.error(className, methodName, 14, code, e.ToString());
                        writeErrorInfoFile(param.ErrorInfoFilePath, ec, code, msg);
                        DispErrorMsg(code, msg);
                        exitCode = ec;
                        break;
                    }

                    // ZIP解凍
                    S1CLODDotNetZip zipProc = new S1CLODDotNetZip();
                    try {
                        // A positive return from ExtractZip counts as success; zero or a negative
                        // value gives exit code 49 with the finished-with-zip-error code.
                        if (zipProc.ExtractZip(zipFilePath, expandDir) > 0) {
                            String msg = (String)Settings.Default[S1CLODConstParams.MSG_CODE_KCPS_FINISHED];
                            // The completion message has no code line, because DispInfoMsg shows
                            // only the message text.
                            DispInfoMsg(msg, null);
                            S1CLCMLog.info(className, methodName, 0,
                                "コード：" + S1CLODConstParams.MSG_CODE_KCPS_FINISHED + "\r\n"+ msg);
                            // Success also sets cleanUpOnExit, so the temp zip and possibly the log
                            // are removed in finally.
                            cleanUpOnExit = true;
                        } else {
                            int ec = 49;
                            String ecd = S1CLODConstParams.MSG_CODE_KCPS_FINISHED_WITH_ZIP_ERROR;
                            String ermsg = (String)Settings.Default[ecd];
                            S1CLCMLog.error(className, methodName, 15, ecd, ermsg);
                            writeErrorInfoFile(param.ErrorInfoFilePath, ec, ecd, ermsg);
                            DispErrorMsg(ecd, ermsg);
                            exitCode = ec;
                            break;
                        }
                    } catch (S1CLODException ex) {
                        // An S1CLODException during extraction also gives exit code 49, but it
                        // carries the exception's own code and message.
                        int ec = 49;
                        String ecd = ex.Code;
                        String ermsg = ex.Message;
                        S1CLCMLog.error(className, methodName, 16, ecd, ermsg);
                        writeErrorInfoFile(param.ErrorInfoFilePath, ec, ecd, ermsg);
                        DispErrorMsg(ecd, ermsg);
                        exitCode = ec;
                        break;
                    }

                    // 処理正常終了
                    writeErrorInfoFile(param.ErrorInfoFilePath, 4096);
                    exitCode = 4096;
                    break;

                } catch (Exception e) {
                    // 予期せぬエラー発生
                    int ec = -1;
                    String ecd = S1CLODConstParams.MSG_CODE_KCPS_UNKNOWN_ERROR;
                    String ermsg = (String)Settings.Default[ecd];
                    S1CLCMLog.error(className, methodName, 17, ecd, ermsg);
                    S1CLCMLog.error(className, methodName, 17, ecd, e.ToString());
                    if (param != null) {
                        writeErrorInfoFile(param.ErrorInfoFilePath, ec, ecd, ermsg);
                    }
                    DispErrorMsg(ecd, ermsg);
                    exitCode = ec;
                    break;
                } finally {
                    // paramファイルが指定されていたら削除してみる
                    if (param != null) {
                        String pf = param.ParamFilePath;
                        try {
                            if (!string.IsNullOrEmpty(pf)) { File.Delete(pf); }
                        } catch (Exception e) {
                            String ecd = S1CLODConstParams.MSG_CODE_KCPS_UNKNOWN_ERROR;
                            String ermsg = (String)Settings.Default[ecd];
                            S1CLCMLog.error(className, methodName, 18, ecd, ermsg);
                            S1CLCMLog.error(className, methodName, 18, ecd, e.Message);
                        }
                        // Cleared so the parsed parameters do not outlive this run.
                        param = null;
                    }

                    // Written before any log deletion below, so a log that is kept always ends
                    // with this line.
                    S1CLCMLog.trace(className, methodName, 0, "EXIT\r\n");
                    // cleanUpOnExit is set only on the cancel paths and on successful extraction.
                    // Every other failure keeps the temp zip and the log for diagnosis.
                    if (cleanUpOnExit) {
                        try {
                            // Delete failures are ignored so that cleanup never changes the exit
                            // code.
                            if (!String.IsNullOrEmpty(zipFilePath)) { File.Delete(zipFilePath); }
                        } catch (Exception) {
                        }
                        try {
                            if (!String.IsNullOrEmpty(logFilePath)) {
                                try {
                                    // A value other than "1" keeps the log; only the string "1" or
                                    // a failed lookup deletes it.
                                    if (appSet[KEY_LOG_DELETE].Equals("1")) {
                                        // ログファイルを削除する
                                        File.Delete(logFilePath);
                                    } 
                                } catch (Exception) {
                                    // app.config読めなかった時もログファイルを削除する
                                    File.Delete(logFilePath);
                                }
                            }
                        } catch (Exception) {
                        }
                    }
                }
            } while (false);
            // Returned after the finally block has run, whichever break was taken.
            return exitCode;
        }

        /// <summary>
        /// Builds the temporary zip name from the local time as 14 digits: a four-digit year, then
        /// two digits each for month, day, 24-hour hour, minute and second, followed by
        /// "_tsuuchisho.zip".
        /// </summary>
        private static String getZipFileName() {
            String className = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name;
            String methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
            S1CLCMLog.trace(className, methodName, 0, "ENTER");
            DateTime dt = DateTime.Now;
            String fileName = String.Format("{0}_tsuuchisho.zip", dt.ToString("yyyyMMddHHmmss"));
            S1CLCMLog.trace(className, methodName, 0, "zipファイル名:" + fileName);
            S1CLCMLog.trace(className, methodName, 0, "EXIT");
            return fileName;
        }

        // CMS数値とPCの証明書の突合
        private static void checkCert(Byte[] pkcs7EncData) {
            // Raises S1CLODException when no local certificate is found, when the package lists no
            // recipients, or when no recipient's issuer and serial number match a local
            // certificate. Any other failure is wrapped as the unknown-error code, so Main can
            // rely on S1CLODException alone.
            String className = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name;
            String methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
            S1CLCMLog.trace(className, methodName, 0, "ENTER");
            try {
                S1CLOASign signTool = new S1CLOASign();
                StringCollection messages = new StringCollection();
                // Collects the locally available certificates along with messages about their
                // validity; an empty list is rejected before the package is decoded.
                S1CLOACertList certs = signTool.getCertListValidityAll(messages);
                int certCount = certs.Count;
                if (certCount == 0) {
                    String code = S1CLODConstParams.MSG_CODE_KCPS_NOT_FOUND_CERT;
                    String msg = (String)Settings.Default[code];
                    S1CLCMLog.error(className, methodName, 1, code, msg);
                    throw new S1CLODException(code, msg);
                }

                // Cryptographic Message Syntax；暗号化メッセージ文法情報を作る
                System.Security.Cryptography.Pkcs.EnvelopedCms cms
                    = new System.Security.Cryptography.Pkcs.EnvelopedCms();
                // A malformed or non-enveloped byte array makes Decode throw, which the generic
                // catch below turns into the unknown-error code.
                cms.Decode(pkcs7EncData);

                // PKCS#7バイナリの数値取得
                System.Security.Cryptography.Pkcs.RecipientInfoCollection recIC = cms.RecipientInfos;
                // A null collection is rejected with its own code so the loop below can enumerate
                // it.
                if (recIC == null) {
                    //存在しない
                    String code = S1CLODConstParams.MSG_CODE_KCPS_NOT_FOUND_RECIPIENTIF;
                    String msg = (String)Settings.Default[code];
                    S1CLCMLog.error(className, methodName, 2, code, msg);
                    throw new S1CLODException(code, msg);
                }

                // CMSに入っている数値とPCの証明書の突合
                bool isMatch = false;
                // Every recipient is compared against every local certificate; the inner loop ends
                // at the first certificate that matches this recipient.
                foreach (System.Security.Cryptography.Pkcs.RecipientInfo ri in recIC) {
                    System.Security.Cryptography.Pkcs.SubjectIdentifier si = ri.RecipientIdentifier;
                    System.Security.Cryptography.Xml.X509IssuerSerial x509is
                        = (System.Security.Cryptography.Xml.X509IssuerSerial)si.Value;
                    String term1Name = x509is.IssuerName;
                    String term1SerialNumber = x509is.SerialNumber;
                    S1CLCMLog.trace(className, methodName, 0,
                        "SerialNumber    =" + term1SerialNumber + "    IssuerName    =" + term1Name);

                    // 発行者名を要素に分割して並べ替える(順序違いを同一とみなすため)
                    String[] separator = new String[] { "," };
                    // Splitting on commas, trimming leading spaces and sorting lets issuer names
                    // that differ only in component order compare equal; for example "CN=A, O=B,
                    // C=JP" becomes C=JP, CN=A, O=B.
                    String[] term1Parts = term1Name.Split(separator, StringSplitOptions.RemoveEmptyEntries);
                    for (int k = 0; k < term1Parts.Length; k++) {
                        term1Parts[k] = term1Parts[k].TrimStart();
                    }
                    StringComparer comparer = StringComparer.OrdinalIgnoreCase;
                    Array.Sort(term1Parts, comparer);

                    for (int i = 0; i < certCount; i++) {
                        S1CLOACert cert = certs[i];
                        String term2Name = cert.Issuer;
                        String term2SerialNumber = cert.SerialNumber;
                        S1CLCMLog.trace(className, methodName, 0,
                            "SerialNumber(MY)=" + term2SerialNumber + "    IssuerName(MY)=" + term2Name);
                        //文字列に変換して文字列比較
                        if (term2SerialNumber.Equals(term1SerialNumber)) {
                            // The cheap whole-string comparison is tried first; the component-wise
                            // comparison runs only when it fails.
                            if (term2Name.Equals(term1Name)) {
                                isMatch = true;
                                break;
                            }
                            String[] term2Parts = term2Name.Split(separator, StringSplitOptions.RemoveEmptyEntries);
                            // Issuers with a different number of components never match, which
                            // also keeps the index loop below within both arrays.
                            if (term1Parts.Length == term2Parts.Length) {
                                for (int k = 0; k < term2Parts.Length; k++) {
                                    term2Parts[k] = term2Parts[k].TrimStart();
                                }
                                // Sorting uses the case-insensitive comparer, but the element
                                // comparison below uses case-sensitive Equals, so components must
                                // match exactly after sorting.
                                Array.Sort(term2Parts, comparer);
                                // Assumed true and cleared at the first component that differs.
                                isMatch = true;
                                for (int k = 0; k < term2Parts.Length; k++) {
                                    if (!term2Parts[k].Equals(term1Parts[k])) {
                                        isMatch = false;
                                        break;
                                    }
                                }
                                if (isMatch) {
                                    break;
                                }
                            }
                        }
                    }
                }

                // 突合が終わった時点で見つかってない場合はエラー
                if (!isMatch) {
                    // Thrown when no recipient matched any local certificate; Main reports it with
                    // exit code 33.
                    String code_ = "S1CLM3035E";
                    String msg_ = (String)Settings.Default[code_];
                    S1CLCMLog.error(className, methodName, 1, code_, msg_);
                    throw new S1CLODException(code_, msg_);
                }
                S1CLCMLog.trace(className, methodName, 0, "EXIT");
            } catch (S1CLODException) {
                throw;
            } catch (S1CLOAException e) {
                String code = S1CLODConstParams.MSG_CODE_KCPS_UNKNOWN_ERROR;
                String msg = (String)Settings.Default[code];
                S1CLCMLog.error(className, methodName, 3, code, msg);
                S1CLCMLog.error(className, methodName, 3, code, e.ToString());
                // The original exception text appears only in the log, not in the exception passed
                // to Main.
                throw new S1CLODException(code, msg);
            } catch (Exception e) {
                String code = S1CLODConstParams.MSG_CODE_KCPS_UNKNOWN_ERROR;
                String msg = (String)Settings.Default[code];
                S1CLCMLog.error(className, methodName, 4, code, msg);
                S1CLCMLog.error(className, methodName, 4, code, e.ToString());
                throw new S1CLODException(code, msg);
            }
        }

        /// <summary>
        /// パラメータファイルを書き込む
        /// </summary>
        /// <param name="filepath"></param>
        /// <param name="exitCode"></param>
        /// <param name="errorId"></param>
        /// <param name="errorMsg"></param>
        private static void writeErrorInfoFile(string filepath, int exitCode,
                        string errorId = null, string errorMsg = null) {

            // Writes the exit code, error ID and message as a small XML file at filepath, or only
            // logs the exit code when no path is given.
            String className = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name;
            String methodName = "writeErrorInfoFile";
            S1CLCMLog.trace(className, methodName, 0, "ENTER");
            // The log shows the code as hex with at least four digits; for example 257 logs as
            // exitCode=0x0101 and 4096 as exitCode=0x1000.
            string exitCodeStr = string.Format("exitCode=0x{0:X4}", exitCode);
            S1CLCMLog.info(className, methodName, 0, exitCodeStr);
            // With no result path only the warning is logged and no file is written; the caller's
            // exit code is unaffected.
            if (string.IsNullOrEmpty(filepath)) {
                String code = S1CLODConstParams.MSG_CODE_KCPS_FILEPATH_NOT_FOUND;
                String msg = (String)Settings.Default[code];
                S1CLCMLog.warn(className, methodName, 1, code, msg);
                S1CLCMLog.trace(className, methodName, 1, "EXIT (NOP)");
                return;
            }

            try {

                // xmlドキュメント作ります
                XmlDocument xmlDoc = new XmlDocument();
                // 要素をすべて作ります
                XmlNode childEleErrInfo = xmlDoc.CreateElement("エラー情報");
                XmlNode childEleResult = xmlDoc.CreateElement("処理結果");
                XmlNode childEleErrorId = xmlDoc.CreateElement("エラーID");
                XmlNode childEleErrorMsg = xmlDoc.CreateElement("エラーメッセージ");
                // 子要素作ります
                childEleResult.InnerText = String.Format("{0:x8}", exitCode);
                // A null or empty ID or message becomes an empty element, so all three children
                // are always present.
                if (!string.IsNullOrEmpty(errorId)) {
                    childEleErrorId.InnerText = errorId;
                } else {
                    childEleErrorId.InnerText = "";
                }
                if (!string.IsNullOrEmpty(errorMsg)) {
                    childEleErrorMsg.InnerText = errorMsg;
                } else {
                    childEleErrorMsg.InnerText = "";
                }

                // XMLヘッダーを作る
                XmlNode xnd = xmlDoc.CreateXmlDeclaration("1.0", "utf-8", null);
                // The declaration is appended first so it is the first node of the saved document.
                xmlDoc.AppendChild(xnd);

                // もういっかいElement名なるもの
                xmlDoc.AppendChild(childEleErrInfo);
                // Explicit whitespace nodes place each child on its own line, indented four
                // spaces, with a closing line break before the root's end tag.
                XmlNode txtNode = xmlDoc.CreateSignificantWhitespace("\r\n    ");
                childEleErrInfo.AppendChild(txtNode);
                childEleErrInfo.AppendChild(childEleResult);
                txtNode = xmlDoc.CreateSignificantWhitespace("\r\n    ");
                childEleErrInfo.AppendChild(txtNode);
                childEleErrInfo.AppendChild(childEleErrorId);
                txtNode = xmlDoc.CreateSignificantWhitespace("\r\n    ");
                childEleErrInfo.AppendChild(txtNode);
                childEleErrInfo.AppendChild(childEleErrorMsg);
                txtNode = xmlDoc.CreateSignificantWhitespace("\r\n");
                childEleErrInfo.AppendChild(txtNode);

                // Set before saving so the hand-built whitespace nodes are written exactly as they
                // are rather than reformatted.
                xmlDoc.PreserveWhitespace = true;

                // セーブします
                xmlDoc.Save(filepath);
            } catch (Exception e) {
                // A save failure is logged and shown but not rethrown, so the caller continues and
                // still returns its own exit code.
                String code = S1CLODConstParams.MSG_KCPS_FILE_WRITE_ERROR;
                String msg = (String)Settings.Default[code];
                S1CLCMLog.error(className, methodName, 1, code, e.ToString());
                S1CLCMLog.error(className, methodName, 1, code, msg);
                // This call reads param, so writeErrorInfoFile must run while param is set.
                DispErrorMsg(code, msg);
            }
            S1CLCMLog.trace(className, methodName, 0, "EXIT");
        }

        /// <summary>
        /// パス文字列チェック
        /// </summary>
        /// <param name="in_path"></param>
        /// <returns></returns>
        public static bool checkPathName(string in_path) {
            // ファイルに使用できない文字列 の 配列を取得
            char[] errChars = System.IO.Path.GetInvalidFileNameChars();

            // Works from the last component backwards; for "abc\def" it checks "def", then "abc",
            // then stops when the remaining directory part yields an empty name.
            string checkName = in_path;
            // もしパス部分にファイル名があるならそれは除外する
            string fileName = System.IO.Path.GetFileName(checkName);
            // An empty string or null gives no file name, so the loop does not run and the path is
            // accepted.
            while (!string.IsNullOrEmpty(fileName)) {
                //ファイル名に禁止された文字が含まれているかどうかを取得する
                if (fileName.IndexOfAny(errChars) >= 0) {
                    // ファイル名に禁止文字が含まれていた時
                    return false;
                }

                //ファイル名にディレクトリ名を付けたものがあったら
                // ディレクトリ名だけを取り出します
                // ファイル名を取得する前のやつに対して処理をします
                checkName = System.IO.Path.GetDirectoryName(checkName);
                // At a root such as "C:\" GetFileName returns an empty string, and for a single
                // name GetDirectoryName returns an empty string, so the loop always ends.
                fileName = System.IO.Path.GetFileName(checkName);
            }

            // Reached only when no component contained a character that is invalid in file names.
            return true;
        }

        /// <summary>
        ///   処理結果ダイアログを表示する
        /// </summary>
        /// <param name="errCode">エラーコード</param>
        /// <param name="errMsg">エラーメッセージ</param>
        /// <param name="url">URL</param>
        /// <returns>なし</returns>
        public static void DispErrorMsg(string errCode, string errMsg, string url = null) {
            // In silent mode nothing is shown; this helper needs param to be set.
            if (!param.IsSilentMode) {
                String exUrl = null;    // 表示ダイアログ用のURL文字列
                if (!String.IsNullOrEmpty(url)) {
                    // When no URL is given exUrl stays null, and string concatenation treats null
                    // as empty, so the text starts with the code line.
                    exUrl = "URL　" + url + "\n\n";
                }
                MessageBox.Show(exUrl + "コード：" + errCode + "\n\n" + errMsg, Settings.Default.MsgCaption,
                      MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        ///   処理結果ダイアログを表示する
        /// </summary>
        /// <param name="code">コード</param>
        /// <param name="warn">警告メッセージ</param>
        /// <param name="url">URL</param>
        /// <param name="forceDisp">強制表示フラグ（trueの場合、サイレントモードでも表示する）</param>
        /// <returns>ダイアログの戻り値</returns>
        public static DialogResult DispWarningMsgYesNo(string code, string warn,
                                                         string url = null, bool forceDisp = false) {
            String exUrl = null;    // 表示ダイアログ用のURL文字列
            if (!String.IsNullOrEmpty(url)) {
                exUrl = "URL　" + url + "\n\n";
            }
            // Starts at No so a silent run without ignore mode answers No without asking.
            DialogResult showDialogResult = System.Windows.Forms.DialogResult.No;
            // Ignore mode makes the default answer Yes; a shown dialog then overrides it with the
            // user's choice.
            if (param.IsIgnoreMode) {
                // 無応答モード
                showDialogResult = System.Windows.Forms.DialogResult.Yes;
            }
            // forceDisp shows the dialog even in silent mode; silent mode with ignore mode returns
            // Yes without showing anything.
            if (!param.IsSilentMode || forceDisp) {
                showDialogResult = MessageBox.Show(exUrl + warn, Settings.Default.MsgCaption,
                                                      MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
            }
            return showDialogResult;
        }

        /// <summary>
        ///   処理結果ダイアログを表示する
        /// </summary>
        /// <param name="code">コード</param>
        /// <param name="warn">警告メッセージ</param>
        /// <param name="url">URL</param>
        /// <returns>なし</returns>
        public static void DispWarningMsgOk(string code, string warn, string url = null) {
            // Shows only the optional URL and the warning text in an OK box, with the warning
            // icon.
            String exUrl = null;    // 表示ダイアログ用のURL文字列
            if (!String.IsNullOrEmpty(url)) {
                exUrl = "URL　" + url + "\n\n";
            }
            // Suppressed in silent mode, like the other dialog helpers, and dependent on param
            // being set.
            if (!param.IsSilentMode) {
                MessageBox.Show(exUrl + warn, Settings.Default.MsgCaption,
                                                                  MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        ///   処理結果ダイアログを表示する
        /// </summary>
        /// <param name="msg">メッセージ</param>
        /// <param name="url">URL</param>
        /// <returns>なし</returns>
        public static void DispInfoMsg(string msg, string url = null) {
            // Uses the information icon; Main calls it only for the completion message.
            String exUrl = null;    // 表示ダイアログ用のURL文字列
            if (!String.IsNullOrEmpty(url)) {
                exUrl = "URL　" + url + "\n\n";
            }
            // Silent mode suppresses the message, so a silent run ends with no dialog at all on
            // success.
            if (!param.IsSilentMode) {
                MessageBox.Show(exUrl + msg, Settings.Default.MsgCaption,
                                                                  MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// モジュールバージョン情報ログ出力
        /// </summary>
        public static void traceModuleVersionInfo() {
            // Logs the file version of the running executable and nine listed DLLs, all looked up
            // in the executable's own directory.
            String methodName = "traceModuleVersionInfo";
            S1CLCMLog.trace(className, methodName, 0, "ENTER");

            // Using the executable's path keeps the lookup independent of the current working
            // directory.
            string executablePath = Application.ExecutablePath;
            string execDirPath = (Path.GetDirectoryName(executablePath)); 
            string execFileName = Path.GetFileName(executablePath);

            // ロギング対象のモジュールファイル名を定義
            string[] moduleFileNames = new string[] {
                execFileName,                   // Officeから復号モジュールファイル
                "S1CLCommon.dll",               // 共通モジュールファイル
                "S1CLOfficeAPI.dll",    　 　  // eSigningAPIモジュールファイル
                "eSigAssist.dll",               // eSigningAPIモジュールファイル
                "ESigCrypto.dll",               // eSigningAPIモジュールファイル
                "ESigGetCert.dll",              // eSigningAPIモジュールファイル
                "eSiglib.dll",                  // eSigningAPIモジュールファイル
                "ESigPKCS7Signature.dll",       // eSigningAPIモジュールファイル
                "ESigVerifyCert.dll",           // eSigningAPIモジュールファイル
                "ESigXmlSign.dll"               // eSigningAPIモジュールファイル
            };

            // ロギング処理
            foreach (string moduleFileName in moduleFileNames) {
                // A module missing from the directory makes GetVersionInfo throw, which ends this
                // loop early; Main's catch around the call absorbs it.
                FileVersionInfo fileVer = 
                    FileVersionInfo.GetVersionInfo(Path.Combine(execDirPath, moduleFileName));
                S1CLCMLog.info(className, methodName, 0, 
                    string.Format("{0} FileVersion:{1}", moduleFileName, fileVer.FileVersion));
            }

            // Not reached when a module lookup throws, so the EXIT trace is missing from the log
            // in that case.
            S1CLCMLog.trace(className, methodName, 0, "EXIT");
        }
    }
}
