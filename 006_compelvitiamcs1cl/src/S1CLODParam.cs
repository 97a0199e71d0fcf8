/*
 * Collects startup parameters from the command line, from a ClickOnce activation URL or from an
 * XML parameter file, and exposes the results as read-only properties. checkCommandLineParam scans
 * the arguments for the /s and /i switches and one file path. It puts a .kcps path into
 * EncryptedNotificationFilePath and any other path into ParamFilePath. GetParameters then branches
 * on deployment: a network-deployed app reads either its activation URL's query string or an XML
 * file in TEMP into a returned dictionary, while any other launch reads the parameter file named
 * earlier into the three path properties and returns null. GetParameters relies on the silent flag
 * and ParamFilePath, which only checkCommandLineParam sets, so that method has to run first for
 * them to matter.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Security;
using System.Deployment.Application;
using System.Reflection;
using System.Windows.Forms;

namespace com.pelvitia.mc.s1.cl
{
    class S1CLODParam
    {
        /// <summary>
        /// This file is looked up in the folder named by the TEMP environment variable when a
        /// network-deployed app starts without activation arguments.
        /// </summary>
        private const String PARAM_FILE_NAME = "OfficeDCPSParam.txt";
        
        /// ===== 起動パラメタ用 =====

        /// <summary>
        /// パラメタファイルのパス
        /// ※ 起動パラメタが無いときや、/sのみの指定のときは、nullが入る。
        /// </summary>
        private String paramFilePath_ = null;
        public String ParamFilePath
        {
            get { return paramFilePath_; }
        }

        /// <summary>
        /// サイレントモードかどうか
        /// </summary>
        private bool paramSilentMode_ = false;
        public bool IsSilentMode
        {
            get { return paramSilentMode_; }
        }

        /// <summary>
        /// サイレントモードでセキュリティ警告を無視するかどうか
        /// </summary>
        private bool paramIgnoreMode_ = false;
        public bool IsIgnoreMode
        {
            get { return paramIgnoreMode_; }
        }

        /// <summary>
        /// ファイル関連付け起動かどうか
        /// </summary>
        private bool isExtKcps_ = false;
        public bool IsExtKcps
        {
            get { return isExtKcps_; }
        }

        /// <summary>
        /// 暗号化通知書類ファイルのファイルパス
        /// </summary>
        private String encryptedNotificationFilePath_ = null;
        public String EncryptedNotificationFilePath
        {
            get { return encryptedNotificationFilePath_; }
        }

        /// <summary>
        /// 復号化解凍先フォルダのパス
        /// </summary>
        private String decryptFileFolder_ = null;
        public String DecryptFileFolder
        {
            get { return decryptFileFolder_; }
        }

        /// <summary>
        /// エラー情報出力先ファイルのファイルパス
        /// </summary>
        private String errorInfoFilePath_ = null;
        public String ErrorInfoFilePath
        {
            get { return errorInfoFilePath_; }
        }

        /**
         * 起動パラメタを取得する。<br>
         * 
         * @return			起動パラメタ
         * @exception       S1CLODException 起動パラメタ異常
         * @throws          S1CLODException 起動パラメタ異常
         * @see   
         * @since           2010.09 初版
         */
        public Dictionary<String, String> GetParameters()
        {
            String className = MethodBase.GetCurrentMethod().DeclaringType.Name;
            String methodName = MethodBase.GetCurrentMethod().Name;
            String messageCode = "";
            String messageBody = "";
            String messageLogFormat = "";

            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "ENTER");

            // Stays null on the non-ClickOnce path, so that path always returns null and reports
            // its results only through the properties.
            Dictionary<String, String> paramDic = null;

            try
            {
                if (ApplicationDeployment.IsNetworkDeployed)
                {
                    S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "ApplicationDeployment.IsNetworkDeployed = true");

                    // The first element of ActivationData is read again below as the activation
                    // URL when the app is started online.
                    String[] args = AppDomain.CurrentDomain.SetupInformation.ActivationArguments.ActivationData;

                    if (args == null || args.Length == 0)
                    {
                        S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "URL文字列：指定なし(=メニュー起動)");

                        // If TEMP is not set, Path.Combine throws ArgumentNullException, and the
                        // outer handler reports it as S1CLM3033E.
                        String paramFile = Path.Combine(
                            Environment.GetEnvironmentVariable("TEMP"), PARAM_FILE_NAME);
                        S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "パラメタファイル：" + paramFile);

                        paramDic = new Dictionary<String, String>();

                        XmlTextReader xtr = null;

                        try
                        {
                            xtr = new XmlTextReader(paramFile);
                            // With no resolver, external DTDs and entities referenced by the file
                            // are not fetched.
                            xtr.XmlResolver = null;

                            String key = null;
                            String value = null;

                            // Each text node is stored under the name of the element read just
                            // before it, so <a><b>x</b></a> yields b=x. Elements without text and
                            // whitespace-only nodes add nothing. A repeated name makes
                            // Dictionary.Add throw, which ends as S1CLM3033E.
                            while (xtr.Read())
                            {
                                switch (xtr.NodeType)
                                {
                                    case XmlNodeType.Element:
                                        key = xtr.LocalName;
                                        break;
                                    case XmlNodeType.Text:
                                        value = xtr.Value;
                                        paramDic.Add(key, value);
                                        break;
                                    default:
                                        break;
                                }
                            }

                            // 起動パラメタファイルのパスを保存する
                            paramFilePath_ = paramFile;
                        }
                        catch (FileNotFoundException e)
                        {
                            // A missing file or folder is logged and treated as having no
                            // parameters. The method returns null, and the outer finally still
                            // writes the EXIT trace.
                            S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_00, Properties.Settings.Default.S1CLM3023I, e.ToString());
                            return null;
                        }
                        catch (DirectoryNotFoundException e)
                        {
                            S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_01, Properties.Settings.Default.S1CLM3023I, e.ToString());
                            return null;
                        }
                        finally
                        {
                            if (xtr != null) xtr.Close();
                        }

                        return paramDic;
                    }
                    else
                    {
                        S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "URL文字列：指定あり(=オンライン起動)");

                        paramDic = new Dictionary<String, String>();

                        // iOS対応、ポストバック回避 ですべてのパラメタがクエリ文字列にのることに
                        String querys = new Uri(AppDomain.CurrentDomain
                            .SetupInformation.ActivationArguments.ActivationData[0]).Query;
                        S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "クエリ文字列：" + querys);

                        // Uri.Query includes the leading '?', which Trim removes. Nothing here
                        // decodes the query, so values keep their escaped form. For example, an
                        // activation URL ending in ?a=1&b=2 gives the pairs a=1 and b=2.
                        querys = querys.Trim("?".ToCharArray());
                        S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "クエリ文字列(trim後)：" + querys);

                        foreach (String query in querys.Split("&".ToCharArray()))
                        {
                            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "パラメタ文字列：" + query);

                            // The name is the text before the first '=' and the value is the text
                            // up to the second '=', so a=b=c stores a=b. A pair with no '=' makes
                            // queryArr[1] throw in the trace below, which ends as S1CLM3033E. This
                            // includes the single empty pair that an empty query produces.
                            String[] queryArr = query.Split("=".ToCharArray());
                            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "パラメタ名：" + queryArr[0]);
                            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "パラメタ値：" + queryArr[1]);

                            // When a name repeats, the first value is kept and later ones are
                            // dropped.
                            if (!paramDic.ContainsKey(queryArr[0]))
                            {
                                paramDic.Add(queryArr[0], queryArr[1]);
                            }
                        }

                        // Silent and ignore modes set from the command line are cleared for an
                        // online launch, and no error is raised for them.
                        if (paramSilentMode_)
                        {
                            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "オンライン起動時には、サイレントモードは無効です。");
                            paramSilentMode_ = false;
                            paramIgnoreMode_ = false;
                        }
                    }
                }
                else
                {
                    S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "ClickOnceアプリではない。");

                    // Only checkCommandLineParam sets this path, and only for a non-.kcps
                    // argument. Without it this branch just traces and returns null.
                    if (!String.IsNullOrEmpty(paramFilePath_))
                    {
						S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "ＡＰＩ起動 起動パラメタファイル：" + paramFilePath_);

						try
						{
							XmlDocument xd = new XmlDocument();
							xd.XmlResolver = null;
							xd.Load(paramFilePath_);

							// GetElementsByTagName matches these names at any depth. When a tag
							// occurs more than once, the last match's InnerText wins, and a
							// missing tag leaves the field as it was.
							foreach (XmlNode xn in xd.GetElementsByTagName(KEY_ENCRYPTED_NOTIFICATION_FILENAME))
							{
								encryptedNotificationFilePath_ = xn.InnerText;
							}
							foreach (XmlNode xn in xd.GetElementsByTagName(KEY_DECRYPTFILE_FOLDER))
							{
								decryptFileFolder_ = xn.InnerText;
							}
							foreach (XmlNode xn in xd.GetElementsByTagName(KEY_ERROR_INFO_FILENAME))
							{
								errorInfoFilePath_ = xn.InnerText;
							}

							// 暗号化通知書類ファイルのファイルパスが指定されていないか
							if (String.IsNullOrEmpty(encryptedNotificationFilePath_) && paramSilentMode_)
							{
								// [S1CLM3003E] 起動パラメタが不正です。
								// を出力して終了
								messageCode = "S1CLM3003E";
								messageBody = Properties.Settings.Default[messageCode].ToString();
								messageLogFormat = messageBody
									+ " (" + KEY_ENCRYPTED_NOTIFICATION_FILENAME + ")";
								// The log line names the offending tag, while the thrown exception
								// carries only the code and the message.
								S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_00,
									messageCode, messageLogFormat);
								throw new S1CLODException(messageCode, messageBody);
							}

							// 暗号化通知書類ファイルのファイルパスが無効で無いか
							if (!S1CLODProgram.checkPathName(encryptedNotificationFilePath_))
							{
								// [S1CLM3033E] ファイルパスに不正な文字列が含まれます
								// を出力して終了
								messageCode = "S1CLM3033E";
								messageBody = Properties.Settings.Default[messageCode].ToString();
								messageLogFormat = messageBody
									+ " (" + KEY_ENCRYPTED_NOTIFICATION_FILENAME + ")";
								S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_01,
									messageCode, messageLogFormat);
								throw new S1CLODException(messageCode, messageBody);
							}

							// 復号化解凍先フォルダのパスが指定されていないか
							if (String.IsNullOrEmpty(decryptFileFolder_) && paramSilentMode_)
							{
								// [S1CLM3003E] 起動パラメタが不正です。
								// を出力して終了
								messageCode = "S1CLM3003E";
								messageBody = Properties.Settings.Default[messageCode].ToString();
								messageLogFormat = messageBody
									+ " (" + KEY_DECRYPTFILE_FOLDER + ")";
								S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_02,
									messageCode, messageLogFormat);
								throw new S1CLODException(messageCode, messageBody);
							}

							// 復号化解凍先フォルダのパスが無効で無いか
							if (!S1CLODProgram.checkPathName(decryptFileFolder_))
							{
								// [S1CLM3033E] ファイルパスに不正な文字列が含まれます
								// を出力して終了
								messageCode = "S1CLM3033E";
								messageBody = Properties.Settings.Default[messageCode].ToString();
								messageLogFormat = messageBody
									+ " (" + KEY_DECRYPTFILE_FOLDER + ")";
								S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_03,
									messageCode, messageLogFormat);
								throw new S1CLODException(messageCode, messageBody);
							}

							// エラー情報出力先ファイルのパスが無効で無いか
							if (!String.IsNullOrEmpty(errorInfoFilePath_) && !S1CLODProgram.checkPathName(errorInfoFilePath_))
							{
								// [S1CLM3033E] ファイルパスに不正な文字列が含まれます
								// を出力して終了
								messageCode = "S1CLM3033E";
								messageBody = Properties.Settings.Default[messageCode].ToString();
								messageLogFormat = messageBody
									+ " (" + KEY_ERROR_INFO_FILENAME + ")";
								S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_04,
									messageCode, messageLogFormat);
								throw new S1CLODException(messageCode, messageBody);
							}
						}
						catch (S1CLODException)
						{
							// Rethrowing keeps the specific codes raised above from being replaced
							// by the generic handler below.
							throw;
						}
						catch (Exception ex)
						{
							// [S1CLM3033E] ファイルパスに不正な文字列が含まれます
							// を出力して終了
							messageCode = "S1CLM3033E";
							// Any other failure, such as a missing or malformed parameter file, is
							// reported as S1CLM3033E, and the log receives the full exception.
							messageBody = Properties.Settings.Default[messageCode].ToString();
							S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_05,
								messageCode, ex.ToString());
							throw new S1CLODException(messageCode, messageBody);
						}
                    }
                    else
                    {
						S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "メニュー起動　起動パラメタファイルなし");
                    }
                }
            }
            catch (S1CLODException)
            {
                // Same pattern as the inner handler: this class's own exceptions pass through, and
                // anything else becomes S1CLM3033E.
                throw;
            }
            catch (Exception ex)
            {
                // [S1CLM3033E] ファイルパスに不正な文字列が含まれます
                // を出力して終了
                messageCode = "S1CLM3033E";
                messageBody = Properties.Settings.Default[messageCode].ToString();
                S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_03,
                    messageCode, ex.ToString());
                throw new S1CLODException(messageCode, messageBody);
            }
            finally
            {
                // Runs on every exit, including the early null returns and thrown exceptions.
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.END, "EXIT");
            }

            // Holds the parsed query pairs after an online launch, and is null for non-ClickOnce
            // launches.
            return paramDic;
        }

        /// <summary>
        /// パラメタファイル中の項目名
        /// </summary>
        static String KEY_ENCRYPTED_NOTIFICATION_FILENAME = "暗号化通知書類ファイル名";
        /// <summary>
        /// These names are matched as XML tag names in the parameter file. They are also appended
        /// to logged error text to show which item failed.
        /// </summary>
        static String KEY_DECRYPTFILE_FOLDER = "復号化解凍先フォルダ";
        static String KEY_ERROR_INFO_FILENAME = "エラー情報出力先ファイル名";

        /**
         * コマンドライン引数を解析する<br>
         * 正当でない場合は、S1CLODExceptionを出力する<br>
         * 
         * @return			起動パラメタ
         * @exception       S1CLOSException 起動パラメタ異常
         * @throws          S1CLOSException 起動パラメタ異常
         * @see   
         * @since           2010.09 初版
         */
        public String checkCommandLineParam(String[] args)
        {
            String className = MethodBase.GetCurrentMethod().DeclaringType.Name;
            String methodName = MethodBase.GetCurrentMethod().Name;
            String messageCode = "";
            String messageBody = "";

            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "ENTER");

            // コマンドライン引数が何も無い場合
            if ((args == null) || (args.Length == 0))
            {
                // Null or empty arguments leave all flags as they were and return null.
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "コマンドライン引数には何も指定されていません。");
                return null;
            }

            // すべてのコマンドライン引数をログに出力する
            int argNum = args.Length;
            String traceText = "";
            for (int i = 0; i < argNum; i++)
            {
                traceText = String.Format("コマンドライン引数[{0}]：{1}", i, args[i]);
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, traceText);
            }

            // ファイルパスを別途取っておく
            String filePath = null;

            // コマンドライン引数の解析
            for (int i = 0; i < argNum; i++)
            {
                // Only "/s", "/S", "/i" and "/I" are recognised. Any other argument not starting
                // with '/' is a path, and so is an absolute path on Linux (one with a second '/', or
                // an existing file); any other '/' argument is ignored. The last path wins. An
                // empty argument has no [0] and throws.
                String arg = args[i];
                if (arg == "/s" || arg == "/S")
                {
                    // サイレントモードをセットする
                    paramSilentMode_ = true;
                }
                else if (arg == "/i" || arg == "/I")
                {
                    // サイレントモードでセキュリティ警告を無視する
                    paramIgnoreMode_ = true;
                }
                else if (arg[0] != '/' || arg.IndexOf('/', 1) > 0 || File.Exists(arg))
                {
                    // ファイルパス
                    filePath = arg;
                }
            }

            // ファイルパスが空なら、
            if (String.IsNullOrEmpty(filePath))
            {
                // For example, /s /i with no path clears both flags here, so the /i check at the
                // end passes. /i alone keeps ignore set with silent off and fails that check.
                if (paramSilentMode_)
                {
                    // 空のファイルパスでサイレントモードはありえないのでメッセージを出してサイレントモードを解除する
                    S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, "メニュー起動時には、サイレントモードは無効です。");
                    paramSilentMode_ = false;
                    paramIgnoreMode_ = false;
                }
            }
            else
            {
                // 引数のファイルが不正な文字列を含んでいないかチェックする
                if (!S1CLODProgram.checkPathName(filePath))
                {
                    // ファイル異常
                    // [S1CLM3025E] 起動パラメタに不正な引数が含まれていました
                    messageCode = "S1CLM3025E";
                    messageBody = Properties.Settings.Default[messageCode].ToString();
                    S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_01,
                        messageCode, messageBody);
                    S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_01,
                        messageCode, filePath);
                    throw new S1CLODException(messageCode, messageBody);
                }

                // 引数のファイルの拡張子を取得する
                String ext = Path.GetExtension(filePath);
                // GetExtension returns an empty string for a path without an extension, and such a
                // path falls through to the parameter-file case. Matching ignores case under the
                // current culture, so .KCPS counts as .kcps.
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, "拡張子：" + ext);
                if (ext.Equals(".kcps", StringComparison.CurrentCultureIgnoreCase))
                {
                    // 暗号化通知書類ファイルの場合は、ファイル関連付け起動である
                    isExtKcps_ = true;
                    // 暗号化通知書類ファイルのパス
                    encryptedNotificationFilePath_ = filePath;
                }
                else
                {
                    // A .dcps path is rejected with S1CLM3025E, so it never becomes ParamFilePath.
                    if (ext.Equals(".dcps", StringComparison.CurrentCultureIgnoreCase))
                    {
                        // これまでのファイルの場合は、エラーである
                        // [S1CLM3025E] 起動パラメタに不正な引数が含まれていました
                        messageCode = "S1CLM3025E";
                        messageBody = Properties.Settings.Default[messageCode].ToString();
                        S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_02,
                            messageCode, messageBody);
                        throw new S1CLODException(messageCode, messageBody);
                    }

                    isExtKcps_ = false;
                    // 起動パラメタファイルのパス
                    paramFilePath_ = filePath;
                }

                // 引数に指定されたファイルが無かったら、ログを出して異常終了
                if (!File.Exists(filePath))
                {
                    // Existence is checked after the name check, so an invalid name reports
                    // S1CLM3025E even when the file is missing. The message code depends on
                    // whether the path was a .kcps file.
                    if (isExtKcps_)
                    {
                        // [S1CLM3032E] 指定された暗号化通知書類ファイルが存在しません
                        messageCode = "S1CLM3032E";
                    }
                    else
                    {
                        // [S1CLM3031E] 指定された起動パラメタファイルが存在しません
                        messageCode = "S1CLM3031E";
                    }
                    messageBody = Properties.Settings.Default[messageCode].ToString();
                    S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_03,
                        messageCode, messageBody);
                    throw new S1CLODException(messageCode, messageBody);
                }

                // A .kcps launch clears silent and ignore modes once the file is found, so /s /i
                // with a .kcps path ends without error.
                if (isExtKcps_)
                {
                    S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, "ファイル関連付け起動時には、サイレントモードは無効です。");
                    paramSilentMode_ = false;
                    paramIgnoreMode_ = false;
                }
            }

            // サイレントモードでセキュリティ警告を無視するのに、サイレントモードが指定されていないとき
            if (paramIgnoreMode_ && !paramSilentMode_)
            {
                // エラー
                // [S1CLM3003E] 起動パラメタが不正です。
                messageCode = "S1CLM3003E";
                // Reached when /i survives without /s, for example with the arguments /i
                // param.xml.
                messageBody = Properties.Settings.Default[messageCode].ToString();
                S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_04,
                    messageCode, messageBody);
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_04, "/iを指定するには、/sの指定がセットで必要です。");
                throw new S1CLODException(messageCode, messageBody);
            }

            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.END, "EXIT");
            // Non-null for a .kcps argument, or when a value remains from an earlier call. A
            // parameter-file launch returns null here, and its file is read later by
            // GetParameters.
            return encryptedNotificationFilePath_;
        }
    }
}
