/*
 * Loads proxy server credentials from a file encrypted with the given key. The constructor checks
 * the path, then analyze decrypts the whole file into memory with S1CLOACipher.decryptFile and
 * parses it as XML. It copies the text of the elements named by KEY_USERID and KEY_PASSWORD into
 * the fields behind the read-only UserID and Password properties. A null, empty or absent path is
 * not an error and yields empty strings. Every failure surfaces as an S1CLOCException carrying a
 * message code whose text is looked up in the application settings.
 */
using System;
using System.Xml;
using System.IO;

namespace com.pelvitia.mc.s1.cl {
    /// <summary>
    /// [プロキシサーバー認証情報保存ファイル]
    /// </summary>
    class S1CLOCProxyParamFile {

        //*[ユーザーID]*
        private String className_;
        private static string KEY_USERID = "ユーザID";
        private string userid_;

        //*[パスワード]*
        private static string KEY_PASSWORD = "パスワード";
        private string password_;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="filePath">filePath:プロキシサーバー認証情報保存ファイルのパス</param>
        public S1CLOCProxyParamFile(string filePath, S1CLOASecretKey key) {
            className_ = GetType().Name;
            string method = "S1CLOCProxyParamFile";

            S1CLCMLog.trace(className_, method, 0, "ENTER");

            // [プロキシサーバー認証情報保存ファイル]ＮＵＬＬまたは存在しない場合は
            // [ユーザーID]と[パスワード]に空を設定する処理
            if (string.IsNullOrEmpty(filePath) || !File.Exists(filePath)) {
                // Early return: both properties return empty strings, and no EXIT trace is
                // written.
                userid_ = "";
                password_ = "";

                return;
            }

            // analyze's own S1CLOCExceptions are logged again here and rethrown as they are; any
            // other exception is replaced by S1CLM0992E.
            try {
                // [ユーザーID]と[パスワード]を取得する処理
                analyze(filePath, key);

            } catch (S1CLOCException eSeikyuu) {
                S1CLCMLog.error(className_, method, 2, eSeikyuu.Code, eSeikyuu.Message);
                throw;

            } catch (Exception e) {
                S1CLCMLog.error(className_, method, 3, "S1CLM0992E", e.Message);
                throw new S1CLOCException("S1CLM0992E", (string)com.pelvitia.mc.s1.cl.Properties.Settings.Default["S1CLM0992E"]);

            }
            S1CLCMLog.trace(className_, method, 0, "EXIT");
        } // S1CLOCProxyParamFile

        /// <summary>
        /// [ユーザーID]
        /// </summary>
        public String UserID {
            get { return userid_; }
        } // UserID

        /// <summary>
        /// [パスワード]
        /// </summary>
        public String Password {
            get { return password_; }
        } // Password

        /// <summary>
        /// [プロキシサーバー認証情報保存ファイル]の内容を暗号化から復号化し、XMLの内容を解析して、
        /// [ユーザーID]と[パスワード]を取得する。
        /// </summary>
        /// <param name="filePath">filePath:プロキシサーバー認証情報保存ファイルのパス</param>  
        private void analyze(string filePath, S1CLOASecretKey key) {

            string method = "analyze";

            S1CLCMLog.trace(className_, method, 0, "ENTER");

            byte[] keepByte = null;
            MemoryStream ms = null;

            try {

                #region [暗号化プロキシサーバー認証情報保存ファイルの内容を復号化]
                try {

                    keepByte = new S1CLOACipher().decryptFile(key, filePath);

                } catch (S1CLOAException eSeikyuu) {
                    // One specific cipher error code maps to S1CLM0033E, and every other cipher
                    // failure to S1CLM0034E; both are then caught below, logged and rethrown.
                    if (eSeikyuu.Code == 536936451L) {
                        throw new S1CLOCException("S1CLM0033E", (string)com.pelvitia.mc.s1.cl.Properties.Settings.Default["S1CLM0033E"]);
                    } else {
                        throw new S1CLOCException("S1CLM0034E", (string)com.pelvitia.mc.s1.cl.Properties.Settings.Default["S1CLM0034E"]);
                    }
                } // try
                // If decryptFile returned null, this constructor throws and the general catch
                // reports S1CLM0034E.
                ms = new MemoryStream(keepByte, true);
                #endregion

                #region [XMLの中身を解析してユーザID、パスワードをセットする]
                XmlDocument doc = new XmlDocument();
                // With no resolver, Load does not fetch external DTDs or entities named in the
                // decrypted document.
                doc.XmlResolver = null;
                doc.Load(ms);

                XmlNodeList userIdList = doc.GetElementsByTagName(KEY_USERID);
                // Every matching element overwrites the field, so the last one wins. With none,
                // the field keeps its default null, not an empty string, and UserID returns null.
                foreach (XmlNode node in userIdList) {
                    this.userid_ = node.InnerText;
                }

                XmlNodeList passwordlist = doc.GetElementsByTagName(KEY_PASSWORD);
                foreach (XmlNode node in passwordlist) {
                    this.password_ = node.InnerText;
                }

                // The stream is closed here on success and in each catch block on failure.
                ms.Close();
                #endregion

            } catch (S1CLOCException eSeikyuu) {
                if (ms != null) {
                    ms.Close();
                }
                S1CLCMLog.error(className_, method, 1, eSeikyuu.Code, eSeikyuu.Message);
                throw;

            } catch (Exception e) {
                if (ms != null) {
                    ms.Close();
                }
                S1CLCMLog.error(className_, method, 2, "S1CLM0034E", e.ToString());

                throw new S1CLOCException("S1CLM0034E", (string)com.pelvitia.mc.s1.cl.Properties.Settings.Default["S1CLM0034E"]);

            } // try

            S1CLCMLog.trace(className_, method, 0, "EXIT");

        } // analyze

    } // S1CLOCProxyParamFile
} // com.pelvitia.mc.s1.cl
