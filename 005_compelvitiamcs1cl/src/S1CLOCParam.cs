/*
 * Reads a parameter file whose path comes from the command line, validates it, and hands out its
 * values and decrypted copies of the files it names. The expected order is: constructor, then
 * checkCommandLineParam to set the file path and the /s and /i flags, then analyzeParam to fill
 * the parameters_ table, create cipher_ and restore the key, and only then the value properties
 * and the get…File methods. Each decrypting method restores the common key through getSecretKey
 * and decrypts the named file with cipher_. It then writes the plain bytes into tempDir_ under the
 * same name minus ".enc". When decryption is switched off, those methods return the stored path
 * unchanged. Failures surface as S1CLOCException carrying a message code whose text is looked up
 * in the application settings.
 */
using System;
using System.Xml;
using System.IO;
using System.Collections;
using System.Windows.Forms;
using System.Reflection;
using System.Collections.Generic;

namespace com.pelvitia.mc.s1.cl
{

    /// <summary>
    ///  OfficeApplication.exeのパラメータをハンドルするクラスです。
    /// </summary>
    public class S1CLOCParam
    {
        // XMLファイルのノード名
        private static String KEY_ENCRYPTED_OFFICE_APPLICATION_FILENAME
            = "暗号化OFFICE申請ファイル名";
        /// <summary>
        /// Each of these strings is used twice: as the XML element name searched for in the
        /// parameter file and as the key under which analyzeParam stores the value in parameters_.
        /// </summary>
        private static String KEY_ENCRYPTED_STRUCTURE_XML_FILENAME
            = "暗号化XMLファイル名";
        private static String KEY_ENCRYPTED_SECRET_KEY_FILENAME
            = "暗号化共通鍵ファイル名";
        private static String KEY_ENCRYPTED_ATTACHFILE_LIST_FILENAME
            = "暗号化添付ファイル一覧ファイル名";
        private static String KEY_ENCRYPTED_LETTER_OF_PROXY_FILENAME
            = "暗号化委任状登録証ファイル名";
        private static String KEY_ARRIVE_NUMBER
            = "到達番号";
        private static String KEY_PARTY_CODE
            = "団体コード";
        private static String KEY_PROCEDURE_ID
            = "手続識別子";
        private static String KEY_PROCEDURE_VERSION
            = "手続バージョン";
        private static String KEY_OFFICESTYLE_VERSION
            = "OFFICE様式バージョン";
        private static String KEY_COOPERATION_KIND
            = "連携種別";
        private static String KEY_RAW_COOPERATION_KIND
            = "RAW連携種別";
        private static String KEY_RESULT_FILE
            = "処理結果出力先ファイル名";
        private static String KEY_ENCRYPTED_LOGIN_FILENAME
            = "暗号化ログイン情報ファイル名";
        private static String KEY_ENCRYPTED_TOOL_RESULT_FILENAME
            = "暗号化署名ツール処理結果出力先ファイル名";
        private static String KEY_ENCRYPTED_RECEIVE_RESULT_FILENAME
            = "暗号化電子請求受付システム処理結果出力先ファイル名";
        private static String KEY_ENCRYPTED_PROXY_FILENAME
            = "暗号化Proxy認証情報ファイル名";
        private static String KEY_SERVER_URL
            = "サーバURL";
        private static String KEY_ERROR_INFO_FILENAME
            = "エラー情報出力先ファイル名";

        /// <summary>
        /// クラス名
        /// </summary>
        private string className_;

        /// <summary>
        /// 一時フォルダ
        /// </summary>
        private string tempDir_;

        /// <summary>
        /// サイレントモードを保持
        /// </summary>
        private bool paramSilentMode_;

        /// <summary>
        /// 無視フラグ
        /// </summary>
        private bool paramIgnoreMode_;

        /// <summary>
        /// 解析済の卓上パラメータ
        /// </summary>
        private Hashtable parameters_;

        /// <summary>
        /// 暗号モジュール
        /// </summary>
        private S1CLOACipher cipher_;

        /// <summary>
        ///  パラメータファイルのパスです。
        /// </summary>
        private string filePath_ = "";

        /// <summary>
        ///  パラメータファイルのパスを取得します。
        /// </summary>
        public string ParamFilePath
        {
            // Stays "" until checkCommandLineParam copies args[0] into it; analyzeParam loads
            // whatever path is here at the time it runs.
            get { return this.filePath_; }
        }
        /// <summary>
        ///  サイレントモード
        /// </summary>
        public bool IsParamSilentMode
        {
            // Set only by a "/s" or "/S" argument in checkCommandLineParam; false otherwise.
            get { return this.paramSilentMode_; }
        }

        /// <summary>
        ///  無視フラグ
        /// </summary>
        public bool IsIgnoreMode
        {
            // Set only by "/i" or "/I"; checkCommandLineParam rejects it unless silent mode is
            // also set.
            get { return this.paramIgnoreMode_; }
        }

        /// <summary>
        ///  復号化要否のフラグ
        /// </summary>
        private bool decryptNecessary_ = true;

        /// <summary>
        ///  コンストラクタ
        /// </summary>
        public S1CLOCParam(bool decryptNecessary, string tempFolder)
        {
            // Taken from the runtime type and passed as the class name to every trace and error
            // log call in this class.
            className_ = this.GetType().Name;
            string methodName = "S1CLOCParam";
            S1CLCMLog.trace(className_, methodName,
                0, "ENTER");

            // Folder into which the get…File methods write decrypted copies; it is combined with
            // the file name and not otherwise checked here.
            tempDir_ = tempFolder;

            // When false, the get…File methods and getAttachFileList skip getSecretKey and cipher_
            // entirely and work on the stored paths as given.
            decryptNecessary_ = decryptNecessary;
            S1CLCMLog.trace(className_, methodName,
                0, "EIXT");
        }

        #region プロパティ
        /// <summary>
        /// 到達番号を取得するプロパティです。
        /// </summary>
        public String ArriveNumber
        {
            // Like the other value properties, this indexes parameters_ directly, so reading it
            // before analyzeParam has run throws NullReferenceException; after it, a parameter
            // that was absent from the file reads as null.
            get { return (String)parameters_[KEY_ARRIVE_NUMBER]; }
        }

        /// <summary>
        /// 団体コードを取得するプロパティです。
        /// </summary>
        public String PartyCode
        {
            get { return (String)parameters_[KEY_PARTY_CODE]; }
        }

        /// <summary>
        /// 手続識別子を取得するプロパティです。
        /// </summary>
        public String ProcedureID
        {
            get { return (String)parameters_[KEY_PROCEDURE_ID]; }
        }
        /// <summary>
        /// 手続バージョンを取得するプロパティです。
        /// </summary>
        public String ProcedureVersion
        {
            get { return (String)parameters_[KEY_PROCEDURE_VERSION]; }
        }

        /// <summary>
        /// 連携種別を取得するプロパティです。
        /// </summary>
        public String CooperationKind
        {
            // After analyzeParam this can be "06" even though the file only allows "01" to "05",
            // because an arrival number rewrites the kind; RawCooperationKind keeps the value as
            // written.
            get { return (String)parameters_[KEY_COOPERATION_KIND]; }
        }
        /// <summary>
        /// RAW連携種別を取得するプロパティです。
        /// </summary>
        public String RawCooperationKind
        {
            // Always the value read from the file, captured before the "06" rewrite in
            // analyzeParam.
            get { return (String)parameters_[KEY_RAW_COOPERATION_KIND]; }
        }
        /// <summary>
        /// OFFICE様式バージョンを取得するプロパティです。
        /// </summary>
        public String OfficeStyleVersion
        {
            get { return (String)parameters_[KEY_OFFICESTYLE_VERSION]; }
        }

        /// <summary>
        /// 委任状添付ファイルパスを取得するプロパティです。
        /// </summary>
        public String LetterOfProxyFilePath
        {
            // Returns the path exactly as written in the parameter file, not a decrypted copy;
            // getLetterOfProxyFile is the decrypting counterpart.
            get { return (String)parameters_[KEY_ENCRYPTED_LETTER_OF_PROXY_FILENAME]; }
        }

        /// <summary>
        /// Filled by analyzeParam with the seven encrypted input paths read from the parameter
        /// file, in a fixed order, including null entries for optional ones that were absent.
        /// </summary>
        private ArrayList _tempList;
        public ArrayList TempFileList
        {
            get
            {
                // Null until analyzeParam has run, and replaced with a fresh list on every call to
                // it.
                return _tempList;
            }
        }

        /// <summary>
        /// 処理結果を取得するプロパティです。
        /// </summary>
        public String ResultFilePath
        {
            get { return (String)parameters_[KEY_RESULT_FILE]; }
        }

        /// <summary>
        /// ログイン情報ファイルを取得するプロパティです。
        /// </summary>
        public String LoginFile
        {
            get { return (String)parameters_[KEY_ENCRYPTED_LOGIN_FILENAME]; }
        }

        /// <summary>
        /// 署名ツールの処理結果情報ファイルを取得するプロパティです。
        /// </summary>
        public String ToolResultFile
        {
            get { return (String)parameters_[KEY_ENCRYPTED_TOOL_RESULT_FILENAME]; }
        }

        /// <summary>
        /// 受付システムの処理結果情報ファイルを取得するプロパティです。
        /// </summary>
        public String ReceiveResultFile
        {
            get { return (String)parameters_[KEY_ENCRYPTED_RECEIVE_RESULT_FILENAME]; }
        }

        /// <summary>
        /// 使用された秘密鍵
        /// </summary>
        private S1CLOASecretKey secretKey_;
        public S1CLOASecretKey SecretKey
        {
            get
            {
                // Holds the key restored at the end of analyzeParam; the get…File methods call
                // getSecretKey again instead of reading this field.
                return secretKey_;
            }
        }

        /// <summary>
        /// Proxy認証情報ファイルを取得するプロパティです。
        /// </summary>
        public String ProxyFile
        {
            get { return (String)parameters_[KEY_ENCRYPTED_PROXY_FILENAME]; }
        }

        // サーバURLの数量を取得するプロパティ
        public int SeverURLS_num
        {
            get
            {
                // After a successful analyzeParam the list holds at least one URL, because an
                // empty list or an empty URL makes it throw before the list is stored.
                return ((List<string>)parameters_[KEY_SERVER_URL]).Count;
            }
        }

        public string[] SeverURLS
        {
            get
            {
                // ToArray copies the list, so changes to the returned array do not reach the
                // stored URLs.
                return ((List<string>)parameters_[KEY_SERVER_URL]).ToArray();
            }
        }

        public string SeverURL_first
        {
            get
            {
                // Element 0 is the first サーバURL element in document order, since analyzeParam adds
                // them in the order GetElementsByTagName yields them.
                return ((List<string>)parameters_[KEY_SERVER_URL])[0];
            }
        }

        /// <summary>
        /// エラー情報出力先ファイルを取得するプロパティです。
        /// </summary>
        public String ErrorInfoFile
        {
            get
            {
                // Unlike the other value getters, this one returns null instead of throwing when
                // analyzeParam has not run or failed before creating the table.
                if (this.parameters_ != null)
                {
                    return (String)parameters_[KEY_ERROR_INFO_FILENAME];
                }
                else
                {
                    return null;
                }
            }
        }
        #endregion プロパティ

        #region メソッド
        /// <summary>
        ///  添付ファイルを取得するメソッドです。
        /// </summary>
        /// <returns>S1CLOCAtachFileList添付ファイルリスト情報</returns>
        public S1CLOCAtachFileList getAttachFileList()
        {
            // Checked before logging or decrypting, so a missing list path gives null with no
            // ENTER trace; this indexer also throws if analyzeParam has not run.
            if (parameters_[KEY_ENCRYPTED_ATTACHFILE_LIST_FILENAME] == null)
            {
                return null;
            }
            string methodName = "getAttachFileList";
            S1CLCMLog.trace(className_, methodName,
                0, "ENTER");

            S1CLOCAtachFileList retList = null;
            // With decryption off, the stored path is handed straight to S1CLOCAtachFileList
            // without touching the temp folder.
            if (!decryptNecessary_)
            {
                retList = new S1CLOCAtachFileList(
                    (string)parameters_[KEY_ENCRYPTED_ATTACHFILE_LIST_FILENAME]);
                S1CLCMLog.trace(className_, methodName,
                    0, "EXIT");
                return retList; // 復号化なし
            }
            try
            {
                // 秘密鍵の復元
                S1CLOASecretKey commonKey = getSecretKey();

                //添付ファイル一覧ファイルを復号化する
                byte[] attechFileList = null;
                try
                {
                    // Decrypts the whole file into memory with the key restored just above;
                    // cipher_ exists only after analyzeParam has run.
                    attechFileList = cipher_.decryptFile(
                        commonKey,
                        (string)parameters_[
                            KEY_ENCRYPTED_ATTACHFILE_LIST_FILENAME]
                    );
                }
                catch (S1CLOAException e)
                {
                    // 536936451 is singled out as a possibly damaged or altered file
                    // (S1CLM0007E). Any other cipher code becomes S1CLM0008E.
                    if (e.Code == 536936451)
                    {
                        // 536936451：ファイルが壊れている可能性（改ざん）
                        throw new S1CLOCException("S1CLM0007E",
                            (String)Properties.Settings.Default["S1CLM0007E"]);
                    }
                    else
                    {
                        // その他
                        throw new S1CLOCException("S1CLM0008E",
                             (String)Properties.Settings.Default["S1CLM0008E"]);
                    }
                }

                // The output name drops every ".enc" in the file name, wherever it appears, so
                // "list.enc" becomes "list" and "a.enc.xml" becomes "a.xml".
                string fileName = new FileInfo(
                                        (string)parameters_[
                                            KEY_ENCRYPTED_ATTACHFILE_LIST_FILENAME]
                                    ).Name.Replace(".enc", "");
                // The decrypted copy lands in tempDir_ regardless of the folder that held the
                // encrypted file.
                string tmpFilePath = Path.Combine(tempDir_, fileName);
                // WriteAllBytes overwrites any file of the same name already in the temp folder.
                System.IO.File.WriteAllBytes(tmpFilePath, attechFileList);

                // The list object is built from the plain copy, not from the encrypted original.
                retList = new S1CLOCAtachFileList(tmpFilePath);
            }
            catch (S1CLOCException exce)
            {
                // S1CLOCException arrives here from getSecretKey or from the code mapping above;
                // it is logged at level 1 and rethrown with its code unchanged.
                S1CLCMLog.error(className_, methodName,
                    1, exce.Code, exce.Message);
                throw;
            }
            catch (Exception e)
            {
                // Any other failure, such as a bad temp path or a write error, is logged twice,
                // once with the message and once with the full exception, and replaced by the
                // general code S1CLM0008E.
                S1CLCMLog.error(className_, methodName,
                    2, "S1CLM0008E", (String)Properties.Settings.Default["S1CLM0008E"]);
                S1CLCMLog.error(className_, methodName,
                    2, "S1CLM0008E", e.ToString());
                throw new S1CLOCException("S1CLM0008E",
                            (String)Properties.Settings.Default["S1CLM0008E"]);
            }

            S1CLCMLog.trace(className_, methodName,
                0, "EIXT");
            return retList;
        }

        /// <summary>
        ///  OFFICE申請データを取得するメソッドです。
        /// </summary>
        /// <returns>復号化したOFFICE申請データファイル名</returns>
        public string getOFFICEApplicationFile()
        {
            // Same flow as getAttachFileList, except that it returns a file path and has no early
            // null check; its code pair is S1CLM0003E for code 536936451 and S1CLM0004E otherwise.
            string methodName = "getOFFICEApplicationFile";
            S1CLCMLog.trace(className_, methodName,
                0, "ENTER");

            string retApplicationFile = null;
            // With decryption off, this is the stored path, or null if the parameters table has no
            // value for it.
            if (!decryptNecessary_)
            {
                retApplicationFile = (string)parameters_[
                                    KEY_ENCRYPTED_OFFICE_APPLICATION_FILENAME];

                S1CLCMLog.trace(className_, methodName,
                    0, "EXIT");
                return retApplicationFile; // 復号化なし
            }

            //暗号化されたOFFICE申請データファイルを復号化する
            try
            {
                // 秘密鍵の復元
                S1CLOASecretKey commonKey = getSecretKey();
                byte[] applicationFile = null;
                try
                {

                    // Decrypts the OFFICE application file named in the parameter file using the
                    // freshly restored common key.
                    applicationFile = cipher_.decryptFile(
                        commonKey,
                        (string)parameters_[
                            KEY_ENCRYPTED_OFFICE_APPLICATION_FILENAME]
                    );
                }
                catch (S1CLOAException e)
                {
                    // Only this cipher code is mapped to S1CLM0003E; every other S1CLOAException
                    // code from decryptFile becomes S1CLM0004E.
                    if (e.Code == 536936451)
                    {
                        // 536936451：ファイルが壊れている可能性（改ざん）
                        throw new S1CLOCException("S1CLM0003E",
                            (String)Properties.Settings.Default["S1CLM0003E"]);
                    }
                    else
                    {
                        // その他
                        throw new S1CLOCException("S1CLM0004E",
                             (String)Properties.Settings.Default["S1CLM0004E"]);
                    }
                }


                // Example: a stored path "C:\in\app.enc" yields "app", which is then combined with
                // tempDir_.
                string fileName = new FileInfo(
                                  (string)parameters_[
                                     KEY_ENCRYPTED_OFFICE_APPLICATION_FILENAME
                                  ]
                                 ).Name.Replace(".enc", "");
                retApplicationFile = Path.Combine(tempDir_, fileName);
                // Overwrites any earlier copy with the same name in the temp folder.
                System.IO.File.WriteAllBytes(retApplicationFile, applicationFile);

            }
            catch (S1CLOCException exce)
            {
                // Logged at level 1 and rethrown, which keeps S1CLM0003E, S1CLM0004E or the key
                // error from getSecretKey intact for the caller.
                S1CLCMLog.error(className_, methodName,
                    1, exce.Code, exce.Message);
                throw;
            }
            catch (Exception e)
            {
                // Any non-S1CLOC failure, including an invalid temp path, becomes S1CLM0004E after
                // the details are logged.
                S1CLCMLog.error(className_, methodName,
                    2, "S1CLM0004E", (String)Properties.Settings.Default["S1CLM0004E"]);
                S1CLCMLog.error(className_, methodName,
                    2, "S1CLM0004E", e.ToString());
                throw new S1CLOCException("S1CLM0004E",
                            (String)Properties.Settings.Default["S1CLM0004E"]);
            }

            S1CLCMLog.trace(className_, methodName,
                0, "EIXT");
            return retApplicationFile;
        }

        /// <summary>
        /// 動的構造XMLデータファイル名を取得するメソッドです。
        /// </summary>
        /// <returns>復号化した動的構造XMLデータファイル名</returns>
        public string getStructureXMLFile()
        {
            // Same decrypt-and-write flow for the structure XML file, with S1CLM0005E for code
            // 536936451 and S1CLM0006E for every other failure.
            string methodName = "getStructureXMLFile";
            S1CLCMLog.trace(className_, methodName,
                0, "ENTER");

            string retXMLFile = null;
            // Returns the stored path as is when decryption is off.
            if (!decryptNecessary_)
            {
                retXMLFile = (string)parameters_[
                                    KEY_ENCRYPTED_STRUCTURE_XML_FILENAME];

                S1CLCMLog.trace(className_, methodName,
                    0, "EXIT");
                return retXMLFile; // 復号化なし
            }

            //暗号化された動的構造XMLデータファイルを復号化する
            try
            {
                // 秘密鍵の復元
                S1CLOASecretKey commonKey = getSecretKey();
                byte[] XMLFile = null;
                try
                {
                    // The key is restored anew on each call through getSecretKey rather than
                    // reusing secretKey_.
                    XMLFile = cipher_.decryptFile(
                        commonKey,
                        (string)parameters_[
                            KEY_ENCRYPTED_STRUCTURE_XML_FILENAME]
                    );
                }
                catch (S1CLOAException e)
                {
                    // Code 536936451 maps to S1CLM0005E; every other cipher code maps to
                    // S1CLM0006E.
                    if (e.Code == 536936451)
                    {
                        // 536936451：ファイルが壊れている可能性（改ざん）
                        throw new S1CLOCException("S1CLM0005E",
                            (String)Properties.Settings.Default["S1CLM0005E"]);
                    }
                    else
                    {
                        // その他
                        throw new S1CLOCException("S1CLM0006E",
                             (String)Properties.Settings.Default["S1CLM0006E"]);
                    }
                }


                // The ".enc" text is stripped from the name only; the extension that remains
                // decides the copy's file name in tempDir_.
                string fileName = new FileInfo(
                                    (string)parameters_[
                                        KEY_ENCRYPTED_STRUCTURE_XML_FILENAME]
                                   ).Name.Replace(".enc", "");
                retXMLFile = Path.Combine(tempDir_, fileName);
                System.IO.File.WriteAllBytes(retXMLFile, XMLFile);
            }
            catch (S1CLOCException exce)
            {
                // Keeps the specific code from the inner mapping or from getSecretKey.
                S1CLCMLog.error(className_, methodName,
                    1, exce.Code, exce.Message);
                throw;
            }
            catch (Exception e)
            {
                // Other exceptions are logged in full and replaced by S1CLM0006E.
                S1CLCMLog.error(className_, methodName,
                    2, "S1CLM0006E", (String)Properties.Settings.Default["S1CLM0006E"]);
                S1CLCMLog.error(className_, methodName,
                    2, "S1CLM0006E", e.ToString());
                throw new S1CLOCException("S1CLM0006E",
                            (String)Properties.Settings.Default["S1CLM0006E"]);
            }

            S1CLCMLog.trace(className_, methodName,
                0, "EIXT");
            return retXMLFile;
        }

        /// <summary>
        /// 委任状登録証データを取得するメソッドです。
        /// </summary>
        /// <returns>復号化した委任状登録証データファイル名</returns>
        public String getLetterOfProxyFile()
        {
            // Same flow for the letter-of-proxy registration file, with the code pair S1CLM0012E
            // and S1CLM0013E.
            string methodName = "getLetterOfProxyFile";
            S1CLCMLog.trace(className_, methodName,
                0, "ENTER");

            string retProxyFile = null;
            // This path is optional unless the cooperation kind is "02", so with decryption off
            // the result can be null.
            if (!decryptNecessary_)
            {
                retProxyFile = (string)parameters_[
                        KEY_ENCRYPTED_LETTER_OF_PROXY_FILENAME];

                S1CLCMLog.trace(className_, methodName,
                    0, "EXIT");
                return retProxyFile; // 復号化なし
            }

            //暗号化された委任状登録証データファイルを復号化する
            try
            {
                // 秘密鍵の復元
                S1CLOASecretKey commonKey = getSecretKey();
                byte[] LetterOfProxyFile = null;
                try
                {
                    // When decryption is on and the parameter was absent, the null path goes to
                    // decryptFile, and the outcome depends on how decryptFile handles it: an
                    // S1CLOAException maps to S1CLM0012E or S1CLM0013E, anything else to
                    // S1CLM0013E.
                    LetterOfProxyFile = cipher_.decryptFile(
                        commonKey,
                        (string)parameters_[
                            KEY_ENCRYPTED_LETTER_OF_PROXY_FILENAME]
                    );
                }
                catch (S1CLOAException e)
                {
                    // Code 536936451 maps to S1CLM0012E; every other cipher code maps to
                    // S1CLM0013E.
                    if (e.Code == 536936451)
                    {
                        // 536936451：ファイルが壊れている可能性（改ざん）
                        throw new S1CLOCException("S1CLM0012E",
                            (String)Properties.Settings.Default["S1CLM0012E"]);
                    }
                    else
                    {
                        // その他
                        throw new S1CLOCException("S1CLM0013E",
                             (String)Properties.Settings.Default["S1CLM0013E"]);
                    }
                }


                // The ".enc" text is removed from the file name before it is placed in tempDir_.
                string fileName = new FileInfo(
                                (string)parameters_[
                                  KEY_ENCRYPTED_LETTER_OF_PROXY_FILENAME]
                                ).Name.Replace(".enc", "");
                retProxyFile = Path.Combine(tempDir_, fileName);
                System.IO.File.WriteAllBytes(retProxyFile, LetterOfProxyFile);

            }
            catch (S1CLOCException exce)
            {
                // Rethrows S1CLOCException unchanged after logging it at level 1.
                S1CLCMLog.error(className_, methodName,
                    1, exce.Code, exce.Message);
                throw;
            }
            catch (Exception e)
            {
                // Any other failure is logged in full and reported as S1CLM0013E.
                S1CLCMLog.error(className_, methodName,
                    2, "S1CLM0013E", (String)Properties.Settings.Default["S1CLM0013E"]);
                S1CLCMLog.error(className_, methodName,
                    2, "S1CLM0013E", e.ToString());
                throw new S1CLOCException("S1CLM0013E",
                            (String)Properties.Settings.Default["S1CLM0013E"]);
            }

            S1CLCMLog.trace(className_, methodName,
                0, "EIXT");
            return retProxyFile;
        }

        /// <summary>
        /// 秘密鍵を取得します
        /// </summary>
        /// <returns>S1CLOASecretKey 秘密鍵</returns>
        private S1CLOASecretKey getSecretKey()
        {
            // Builds the private key from two fragments, then uses it to decrypt the encrypted
            // common-key file named by KEY_ENCRYPTED_SECRET_KEY_FILENAME and returns the restored
            // common key.
            string methodName = "getSecretKey";
            S1CLCMLog.trace(className_, methodName,
                0, "ENTER");

            S1CLOASecretKey retCommonKey = null;

            try
            {
                // 秘密鍵フラグメント1を取得
                S1CLOCPKFragment1 fragment1 = new S1CLOCPKFragment1();
                // The two fragment strings are joined in a fixed order, fragment1 then fragment2,
                // before being passed to getPrivateKey.
                String stFragment1 = fragment1.Fragment;

                // 秘密鍵フラグメント2を取得
                S1CLOCPKFragment2 fragment2 = new S1CLOCPKFragment2();
                String stFragment2 = fragment2.Fragment;

                // Needs cipher_, which analyzeParam creates just before its own call to this
                // method.
                S1CLOAPrivateKey secretKey = cipher_.getPrivateKey(
                    stFragment1 + stFragment2);

                // 秘密鍵と暗号化共通鍵ファイルから共通鍵を復元する
                //CommonKeyFile
                string secretKeyFile = (String)parameters_[
                                            KEY_ENCRYPTED_SECRET_KEY_FILENAME];
                // The common-key file path comes from parameters_, so analyzeParam must have
                // stored it; it is a required parameter there.
                retCommonKey = cipher_.restoreSecretKey(secretKey,
                    secretKeyFile);

            }
            catch (S1CLOAException ee)
            {
                //復号できなかった場合
                if (ee.Code == 536936450L)
                {
                    // Cipher code 536936450 maps to S1CLM0002E at log level 1; every other
                    // S1CLOAException code maps to S1CLM0001E at level 2.
                    S1CLCMLog.error(className_, methodName, 1, "S1CLM0002E",
                        (String)Properties.Settings.Default["S1CLM0002E"]);
                    throw new S1CLOCException("S1CLM0002E",
                        (String)Properties.Settings.Default["S1CLM0002E"]);
                }
                else
                {
                    S1CLCMLog.error(className_, methodName, 2, "S1CLM0001E",
                        (String)Properties.Settings.Default["S1CLM0001E"]);
                    throw new S1CLOCException("S1CLM0001E",
                        (String)Properties.Settings.Default["S1CLM0001E"]);
                }
            }
            catch (Exception e)
            {
                // Failures outside the cipher library, such as a null cipher_ or parameters_, are
                // also reported as S1CLM0002E, with the exception logged at level 3.
                S1CLCMLog.error(className_, methodName, 3, "S1CLM0002E",
                       (String)Properties.Settings.Default["S1CLM0002E"]);
                S1CLCMLog.error(className_, methodName, 3, "S1CLM0002E", e.ToString());
                throw new S1CLOCException("S1CLM0002E",
                    (String)Properties.Settings.Default["S1CLM0002E"]);
            }

            // Only reached when both the private key and the common key were restored without an
            // exception.
            S1CLCMLog.trace(className_, methodName, 0, "EIXT");

            return retCommonKey;
        }

        /// <summary>
        ///  卓上パラメータ（XMLファイル）を解析するメソッドです。
        /// </summary>
        public void analyzeParam()
        {

            // Reads the parameter file at filePath_, checks the required values, probes the output
            // paths, fills parameters_ and _tempList, then creates cipher_ and restores
            // secretKey_. Every failure leaves as S1CLOCException.
            string methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
            S1CLCMLog.trace(className_, methodName,
                0, "ENTER");

            try
            {
                // Both collections are recreated on each call, so a second call starts from an
                // empty table and the Hashtable.Add calls below never meet an existing key.
                _tempList = new ArrayList();
                //解析後のパラメータを格納するためのHashtableの初期化
                parameters_ = new Hashtable();

                // XMLファイルの読み込み
                XmlDocument XMLDoc = new XmlDocument();
                // filePath_ is "" unless checkCommandLineParam ran first; a failed load lands in
                // the generic catch and becomes S1CLM0020E.
                XMLDoc.Load(filePath_);

                //ノード値を格納するための変数
                String stEncryptedOFFICEApplicationFileName = null;
                String stEncryptedStructureXMLFileName = null;
                String stEncryptedSecretKeyFileName = null;
                String stEncryptedAttachFileListFileName = null;
                String stEncryptedLetterOfProxyFileName = null;
                String stArriveNumber = null;
                String stPartyCode = null;
                String stProcedureID = null;
                String stProcedureVersion = null;
                String stOFFICEStyleVersion = null;
                String stCooperationKind = null;
                String stRawCooperationKind = null;
                String stResultFile = null;
                String stEncryptedLoginFile = null;
                String stToolResultFile = null;
                String stReceiveResultFile = null;
                String stEncryptedProxyFile = null;
                List<string> serverURLS_list = new List<string>();
                String stErrorInfoFile = null;

                // 暗号化OFFICE申請データファイル名のノード値を取得
                foreach (XmlNode locOFFICEApplicationFile in
                    XMLDoc.GetElementsByTagName(
                    KEY_ENCRYPTED_OFFICE_APPLICATION_FILENAME))
                {
                    // If the element occurs more than once, each pass overwrites the variable, so
                    // the last occurrence in the document wins; if it is missing, the value stays
                    // null. The same holds for every single-value loop below.
                    stEncryptedOFFICEApplicationFileName = locOFFICEApplicationFile.InnerText;
                }

                // 暗号化動的構造XMLファイル名のノード値を取得
                foreach (XmlNode locStructureXML in
                    XMLDoc.GetElementsByTagName(
                    KEY_ENCRYPTED_STRUCTURE_XML_FILENAME))
                {
                    stEncryptedStructureXMLFileName = locStructureXML.InnerText;
                }

                //暗号化共通鍵ファイル名のノード値を取得
                foreach (XmlNode locCommonKeyFile in
                    XMLDoc.GetElementsByTagName(
                    KEY_ENCRYPTED_SECRET_KEY_FILENAME))
                {
                    // This value is what getSecretKey later reads to locate the encrypted common
                    // key.
                    stEncryptedSecretKeyFileName = locCommonKeyFile.InnerText;
                }

                //暗号化添付ファイル一覧ファイル名のノード値を取得
                foreach (XmlNode locAttachFileList in
                    XMLDoc.GetElementsByTagName(
                    KEY_ENCRYPTED_ATTACHFILE_LIST_FILENAME))
                {
                    stEncryptedAttachFileListFileName = locAttachFileList.InnerText;
                }

                // 委任状添付ファイルパスのノード値を取得
                foreach (XmlNode locLetterOfProxy in
                        XMLDoc.GetElementsByTagName(
                        KEY_ENCRYPTED_LETTER_OF_PROXY_FILENAME))
                {
                    // Optional here; it becomes required only for cooperation kind "02" in the
                    // checks below.
                    stEncryptedLetterOfProxyFileName = locLetterOfProxy.InnerText;
                }

                //到達番号のノード値を取得
                foreach (XmlNode locArriveNumber in
                    XMLDoc.GetElementsByTagName(KEY_ARRIVE_NUMBER))
                {
                    // The arrival number is optional in general, but it is required for kind "05"
                    // and rewrites the other kinds to "06" when present.
                    stArriveNumber = locArriveNumber.InnerText;
                }

                //団体コードのノード値を取得
                foreach (XmlNode locPartyCode in
                    XMLDoc.GetElementsByTagName(KEY_PARTY_CODE))
                {
                    stPartyCode = locPartyCode.InnerText;
                }

                //手続識別子のノード値を取得
                foreach (XmlNode locProcedureID in
                    XMLDoc.GetElementsByTagName(KEY_PROCEDURE_ID))
                {
                    stProcedureID = locProcedureID.InnerText;
                }

                //手続バージョンのノード値を取得
                foreach (XmlNode locProcedureVersion in
                    XMLDoc.GetElementsByTagName(KEY_PROCEDURE_VERSION))
                {
                    stProcedureVersion = locProcedureVersion.InnerText;
                }

                //OFFICE様式バージョンのノード値を取得
                foreach (XmlNode locOFFICEStyleVersion in
                    XMLDoc.GetElementsByTagName(KEY_OFFICESTYLE_VERSION))
                {
                    stOFFICEStyleVersion = locOFFICEStyleVersion.InnerText;
                }

                //連携種別のノード値を取得
                foreach (XmlNode locCooperationKind in
                    XMLDoc.GetElementsByTagName(KEY_COOPERATION_KIND))
                {
                    stCooperationKind = locCooperationKind.InnerText;
                    // Copies the value as read, before any rewrite to "06", so RawCooperationKind
                    // keeps what the file said.
                    stRawCooperationKind = stCooperationKind;
                }

                //処理結果出力先ファイル名のノード値を取得
                foreach (XmlNode locResultFile in
                    XMLDoc.GetElementsByTagName(KEY_RESULT_FILE))
                {
                    stResultFile = locResultFile.InnerText;
                }

                // 暗号化ログイン情報ファイル名のノード値を取得
                foreach (XmlNode locLoginFile in
                    XMLDoc.GetElementsByTagName(
                    KEY_ENCRYPTED_LOGIN_FILENAME))
                {
                    stEncryptedLoginFile = locLoginFile.InnerText;
                }

                // 暗号化署名ツール処理結果出力先ファイル名のノード値を取得
                foreach (XmlNode locToolResultFile in
                    XMLDoc.GetElementsByTagName(
                    KEY_ENCRYPTED_TOOL_RESULT_FILENAME))
                {
                    stToolResultFile = locToolResultFile.InnerText;
                }

                // 暗号化電子申請受付システム処理結果出力先ファイル名のノード値を取得
                foreach (XmlNode locReceiveResultFile in
                    XMLDoc.GetElementsByTagName(
                    KEY_ENCRYPTED_RECEIVE_RESULT_FILENAME))
                {
                    stReceiveResultFile = locReceiveResultFile.InnerText;
                }

                // 暗号化Proxy認証情報ファイル名のノード値を取得
                foreach (XmlNode locProxyFile in
                    XMLDoc.GetElementsByTagName(
                    KEY_ENCRYPTED_PROXY_FILENAME))
                {
                    stEncryptedProxyFile = locProxyFile.InnerText;
                }

                // サーバURLのノード値を取得
                foreach (XmlNode node in XMLDoc.GetElementsByTagName(KEY_SERVER_URL))
                {
                    // Unlike the single-value elements, every サーバURL element is kept, in document
                    // order, including empty ones, which the checks below then reject.
                    serverURLS_list.Add(node.InnerText);
                }

                // エラー情報出力先ファイル名のノード値を取得
                foreach (XmlNode locErrorInfoFile in XMLDoc.GetElementsByTagName(
                    KEY_ERROR_INFO_FILENAME))
                {
                    stErrorInfoFile = locErrorInfoFile.InnerText;
                }

                // The null and empty checks that follow all set this flag instead of throwing, so
                // every missing required value is logged with its own level number before one
                // S1CLM0014E is thrown.
                bool isInvalid = false;

                //null、空文字判定
                if (string.IsNullOrEmpty(stEncryptedOFFICEApplicationFileName))
                {
                    S1CLCMLog.error(className_, methodName,
                                    1, "S1CLM0014E",
                                    String.Concat(KEY_ENCRYPTED_OFFICE_APPLICATION_FILENAME, "がnull、または空文字です。"));
                    isInvalid = true;
                }
                //null、空文字判定
                if (string.IsNullOrEmpty(stEncryptedStructureXMLFileName))
                {
                    S1CLCMLog.error(className_, methodName,
                                    2, "S1CLM0014E",
                                    String.Concat(KEY_ENCRYPTED_STRUCTURE_XML_FILENAME, "がnull、または空文字です。")
                                    );
                    isInvalid = true;
                }
                //null、空文字判定
                if (string.IsNullOrEmpty(stEncryptedSecretKeyFileName))
                {
                    S1CLCMLog.error(className_, methodName,
                                3, "S1CLM0014E",
                                String.Concat(KEY_ENCRYPTED_SECRET_KEY_FILENAME, "がnull、または空文字です。"));
                    isInvalid = true;
                }
                //null、空文字判定
                if (string.IsNullOrEmpty(stEncryptedAttachFileListFileName))
                {
                    S1CLCMLog.error(className_, methodName,
                                    4, "S1CLM0014E",
                                    String.Concat(KEY_ENCRYPTED_ATTACHFILE_LIST_FILENAME, "がnull、または空文字です。"));
                    isInvalid = true;
                }
                //null、空文字判定
                if (string.IsNullOrEmpty(stPartyCode))
                {
                    S1CLCMLog.error(className_, methodName,
                                    5, "S1CLM0014E",
                                    String.Concat(KEY_PARTY_CODE, "がnull、または空文字です。"));
                    isInvalid = true;
                }
                //null、空文字判定
                if (string.IsNullOrEmpty(stProcedureID))
                {
                    S1CLCMLog.error(className_, methodName,
                                    6, "S1CLM0014E",
                                    String.Concat(KEY_PROCEDURE_ID, "がnull、または空文字です。"));
                    isInvalid = true;
                }
                //null、空文字判定
                if (string.IsNullOrEmpty(stProcedureVersion))
                {
                    S1CLCMLog.error(className_, methodName,
                                    7, "S1CLM0014E",
                                    String.Concat(KEY_PROCEDURE_VERSION, "がnull、または空文字です。"));
                    isInvalid = true;
                }
                //null、空文字判定
                if (string.IsNullOrEmpty(stOFFICEStyleVersion))
                {
                    S1CLCMLog.error(className_, methodName,
                                    8, "S1CLM0014E",
                                    String.Concat(KEY_OFFICESTYLE_VERSION, "がnull、または空文字です。"));
                    isInvalid = true;
                }

                //null、空文字判定
                if (string.IsNullOrEmpty(stCooperationKind))
                {
                    S1CLCMLog.error(className_, methodName,
                                    9, "S1CLM0014E",
                                    String.Concat(KEY_COOPERATION_KIND, "がnull、または空文字です。"));
                    isInvalid = true;
                }

                // An absent サーバURL element and an empty one are logged differently, but both share
                // level 10 and mark the parameters invalid.
                if (serverURLS_list.Count == 0)
                {
                    S1CLCMLog.error(className_, methodName,
                                    10, "S1CLM0014E",
                                    String.Concat(KEY_SERVER_URL, "が指定されていません。"));
                    isInvalid = true;
                }

                // Each URL is checked on its own, so two empty elements produce two log lines.
                foreach (string url in serverURLS_list)
                {
                    //null、空文字判定
                    if (string.IsNullOrEmpty(url))
                    {
                        S1CLCMLog.error(className_, methodName,
                            10, "S1CLM0014E",
                            String.Concat(KEY_SERVER_URL, "がnull、または空文字です。"));
                        isInvalid = true;
                    }
                }

                //エラー情報出力先ファイル名にパスが指定されていた場合の処理
                if (!string.IsNullOrEmpty(stErrorInfoFile))
                {
                    try
                    {
                        // File.Create makes the file or truncates an existing one to zero length,
                        // then the using block closes it at once; this checks the path is writable
                        // and leaves an empty file.
                        using (System.IO.File.Create(stErrorInfoFile)) { }
                    }
                    catch (Exception e)
                    {
                        // A bad error-info path throws at once with S1CLM0014E, ahead of the
                        // accumulated validity check.
                        string errorCode = "S1CLM0014E";
                        string errorMessage = (String)Properties.Settings.Default[errorCode];
                        S1CLCMLog.error(className_, methodName, 17,
                            errorCode, e.ToString());
                        throw new S1CLOCException(errorCode, errorMessage);
                    }
                }
                //エラー情報出力先ファイルのパスをMapに格納する
                parameters_.Add(
                        KEY_ERROR_INFO_FILENAME, stErrorInfoFile);


                //上記の検査でnull、空文字の要素があった場合エラー
                if (isInvalid)
                {
                    // By this point the error-info path is already in parameters_, so
                    // ErrorInfoFile still returns it when this throw ends the analysis.
                    throw new S1CLOCException("S1CLM0014E",
                        (String)Properties.Settings.Default["S1CLM0014E"]);
                }

                //連携種別　不正値判定 "01", "02", "03", "04", "05"
                if (!stCooperationKind.Equals("01")
                    && !stCooperationKind.Equals("02")
                    && !stCooperationKind.Equals("03")
                    && !stCooperationKind.Equals("04")
                    && !stCooperationKind.Equals("05"))
                {
                    // stCooperationKind is known to be non-empty here, so Equals cannot meet a
                    // null; anything outside "01" to "05", such as "1" or "06", is rejected.
                    S1CLCMLog.error(className_, methodName,
                                    11, "S1CLM0014E",
                                    "連携種別が想定外です。");
                    throw new S1CLOCException("S1CLM0014E",
                             (String)Properties.Settings.Default["S1CLM0014E"]);
                }
                //委任状の"暗号化委任状登録証ファイル名"が不正値判定
                if (stCooperationKind.Equals("02"))
                {
                    // For kind "02" the letter-of-proxy file becomes mandatory; for the other
                    // kinds an empty value is accepted and stored as is.
                    if (stEncryptedLetterOfProxyFileName == null
                        || stEncryptedLetterOfProxyFileName.Length == 0)
                    {
                        S1CLCMLog.error(className_, methodName,
                                    12, "S1CLM0014E",
                                    "連携種別が代理申請(添付)で暗号化委任状登録証ファイル名が空です。");
                        throw new S1CLOCException("S1CLM0014E",
                            (String)Properties.Settings.Default["S1CLM0014E"]);
                    }
                }
                //「05 職権訂正」の時。
                if (stCooperationKind.Equals("05"))
                {
                    // Kind "05" requires an arrival number; without one the analysis stops with
                    // S1CLM0014E at level 13.
                    if (stArriveNumber == null
                        || stArriveNumber.Length == 0)
                    {
                        S1CLCMLog.error(className_, methodName,
                                    13, "S1CLM0014E",
                                    "連携種別が職権訂正で到達番号が空です。");
                        throw new S1CLOCException("S1CLM0014E",
                            (String)Properties.Settings.Default["S1CLM0014E"]);
                    }
                }

                //到達番号ありの場合は「06 補正入力」と解釈し直しする。
                if (stArriveNumber != null
                        && stArriveNumber.Length != 0
                        && !stCooperationKind.Equals("04")
                        && !stCooperationKind.Equals("05"))
                {
                    // Example: kind "01" with arrival number "12345" logs the change and stores
                    // "06" as CooperationKind while RawCooperationKind stays "01"; kinds "04" and
                    // "05" keep their value even with an arrival number.
                    S1CLCMLog.trace(className_, methodName,
                                    0, String.Format("補正入力(連携種別{0}->06) 到達番号({1})",
                                                    stCooperationKind, stArriveNumber));
                    // The rewrite happens after the "01" to "05" check, so "06" only ever comes
                    // from this line, never from the file.
                    stCooperationKind = "06";
                }

                // 処理結果出力先ファイル名が指定されていた場合の処理
                if (stResultFile != null && !stResultFile.Equals(String.Empty))
                {
                    try
                    {
                        // Same create-or-truncate probe as for the error-info file; an existing
                        // result file is emptied even when the analysis later fails.
                        using (System.IO.File.Create(stResultFile)) { }
                    }
                    catch (Exception e)
                    {
                        String errorCode = "S1CLM0014E";

                        // 処理結果出力先ファイルに指定されているパスが有効ではない場合、エラー
                        S1CLCMLog.error(className_, methodName,
                                        14, errorCode,
                                        "処理結果出力先ファイル名に指定されているパスが有効ではありません。");
                        // The first log line gives the fixed explanation and the second the
                        // exception text, both under level 14.
                        S1CLCMLog.error(className_, methodName, 14, errorCode,
                                        e.ToString());

                        throw new S1CLOCException(errorCode,
                            (String)Properties.Settings.Default[errorCode]);
                    }
                }

                //署名ツール処理結果出力先ファイル名がnullまたは、空文字ではない場合判定
                if (!string.IsNullOrEmpty(stToolResultFile))
                {
                    try
                    {
                        // Probes the signing-tool result path the same way, truncating any
                        // existing file, and fails with level 15.
                        using (System.IO.File.Create(stToolResultFile)) { }
                    }
                    catch (Exception e)
                    {
                        String errorCode = "S1CLM0014E";
                        // 署名ツール処理結果出力先ファイルに指定されているパスが有効ではない場合、エラー
                        S1CLCMLog.error(className_, methodName,
                                        15, errorCode,
                                        "暗号化署名ツール処理結果出力先ファイル名に指定されているパスが有効ではありません。");
                        S1CLCMLog.error(className_, methodName,
                                        15, errorCode, e.ToString());

                        throw new S1CLOCException(errorCode,
                            (String)Properties.Settings.Default[errorCode]);
                    }
                }

                //受付システム処理結果出力先ファイル名がnullまたは、空文字ではない場合判定
                if (!string.IsNullOrEmpty(stReceiveResultFile))
                {
                    try
                    {
                        // Probes the reception-system result path the same way, and fails with
                        // level 16.
                        using (System.IO.File.Create(stReceiveResultFile)) { }

                    }
                    catch (Exception e)
                    {
                        String errorCode = "S1CLM0014E";
                        // 受付システム処理結果出力先ファイルに指定されているパスが有効ではない場合、エラー
                        S1CLCMLog.error(className_, methodName,
                                        16, errorCode,
                                        "暗号化電子請求受付システム処理結果出力先ファイル名に指定されているパスが有効ではありません。");
                        S1CLCMLog.error(className_, methodName,
                                        16, errorCode, e.ToString());

                        throw new S1CLOCException(errorCode,
                            (String)Properties.Settings.Default[errorCode]);
                    }
                }

                //暗号化OFFICE申請データファイル名のパスをMapに格納する
                parameters_.Add(
                        KEY_ENCRYPTED_OFFICE_APPLICATION_FILENAME,
                        stEncryptedOFFICEApplicationFileName);

                //暗号化動的構造XMLファイル名のパスをMapに格納する
                parameters_.Add(
                        KEY_ENCRYPTED_STRUCTURE_XML_FILENAME,
                        stEncryptedStructureXMLFileName);

                //暗号化委任状登録証ファイル名のパスをMapに格納する
                parameters_.Add(
                        KEY_ENCRYPTED_LETTER_OF_PROXY_FILENAME,
                        stEncryptedLetterOfProxyFileName);

                //暗号化共通鍵ファイル名のパスをMapに格納する
                parameters_.Add(
                        KEY_ENCRYPTED_SECRET_KEY_FILENAME,
                        stEncryptedSecretKeyFileName);

                //暗号化添付ファイル一覧ファイル名のパスをMapに格納する
                parameters_.Add(
                        KEY_ENCRYPTED_ATTACHFILE_LIST_FILENAME,
                        stEncryptedAttachFileListFileName);

                //手続バージョンをMapに格納する
                parameters_.Add(
                    KEY_PROCEDURE_VERSION, stProcedureVersion);

                //手続識別子をMapに格納する
                parameters_.Add(
                    KEY_PROCEDURE_ID, stProcedureID);

                //手続到達番号をMapに格納する
                parameters_.Add(
                   KEY_ARRIVE_NUMBER, stArriveNumber);

                //団体コードをMapに格納する
                parameters_.Add(
                    KEY_PARTY_CODE, stPartyCode);

                //OFFICE様式バージョンをMapに格納する
                parameters_.Add(
                    KEY_OFFICESTYLE_VERSION, stOFFICEStyleVersion);

                //連携種別をMapに格納する
                parameters_.Add(
                    KEY_COOPERATION_KIND, stCooperationKind);

                //RAW連携種別をMapに格納する
                parameters_.Add(
                    KEY_RAW_COOPERATION_KIND, stRawCooperationKind);

                //処理結果出力先ファイル名のパスをMapに格納する
                parameters_.Add(
                    KEY_RESULT_FILE, stResultFile);

                //暗号化ログイン情報ファイル名をMapに格納する
                parameters_.Add(
                        KEY_ENCRYPTED_LOGIN_FILENAME,
                        stEncryptedLoginFile);

                //暗号化署名ツール処理結果出力先ファイル名をMapに格納する
                parameters_.Add(
                        KEY_ENCRYPTED_TOOL_RESULT_FILENAME,
                        stToolResultFile);

                //暗号化受付システム処理結果出力先ファイル名のパスをMapに格納する
                parameters_.Add(
                        KEY_ENCRYPTED_RECEIVE_RESULT_FILENAME,
                        stReceiveResultFile);

                //暗号化Proxy認証情報ファイル名のパスをMapに格納する
                parameters_.Add(
                        KEY_ENCRYPTED_PROXY_FILENAME,
                        stEncryptedProxyFile);

                //サーバURLをMapに格納する
                parameters_.Add(
                        KEY_SERVER_URL,
                        serverURLS_list);

                // The entries are added in a fixed order: application, structure XML, letter of
                // proxy, common key, attachment list, login and proxy files; absent optional ones
                // are stored as null.
                _tempList.Add(stEncryptedOFFICEApplicationFileName);
                _tempList.Add(stEncryptedStructureXMLFileName);
                _tempList.Add(stEncryptedLetterOfProxyFileName);
                _tempList.Add(stEncryptedSecretKeyFileName);
                _tempList.Add(stEncryptedAttachFileListFileName);
                _tempList.Add(stEncryptedLoginFile);
                _tempList.Add(stEncryptedProxyFile);

                // 暗号Toolの生成
                cipher_ = new S1CLOACipher();
                // 秘密鍵取得
                secretKey_ = getSecretKey();
            }
            catch (S1CLOCException)
            {
                // S1CLOCException, including every S1CLM0014E above and the key errors from
                // getSecretKey, passes through with its code unchanged.
                throw;
            }
            catch (S1CLOAException cae)
            {
                // Any S1CLOAException that reaches this point is reported as S1CLM0020E, with both
                // the message text and the cipher message logged at level 19.
                String errorCode = "S1CLM0020E";
                String errorMessage = (String)Properties.Settings.Default[errorCode];
                // ログファイル出力
                S1CLCMLog.error(className_, methodName, 19,
                    errorCode, errorMessage);
                S1CLCMLog.error(className_, methodName, 19,
                    errorCode, cae.Message);
                throw new S1CLOCException(errorCode, errorMessage);

            }
            catch (Exception e)
            {
                // Everything else, such as an unreadable or malformed XML file, is logged in full
                // at level 20 and reported as S1CLM0020E.
                String errorCode = "S1CLM0020E";
                String errorMessage = (String)Properties.Settings.Default[errorCode];
                // ログファイル出力
                S1CLCMLog.error(className_, methodName, 20,
                    errorCode, errorMessage);
                S1CLCMLog.error(className_, methodName, 20,
                    errorCode, e.ToString());
                throw new S1CLOCException(errorCode, errorMessage);

            }

            // Only reached when the parameters are valid, the output paths were created and the
            // key was restored.
            S1CLCMLog.trace(className_, methodName,
                    0, "EIXT");
        }

        #region コーマンド引数の可否チェック
        /// <summary>
        ///  コーマンド引数の可否チェック
        /// </summary>
        /// <param name="args">コマンドライン引数</param>
        /// <returns>パラメータ</returns>
        public String checkCommandLineParam(string[] args)
        {
            // Takes the parameter-file path from args[0] and the /s and /i options from the
            // remaining arguments. Before returning the path, it checks the path's characters, the
            // file's existence and the option combination.
            string methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
            S1CLCMLog.trace(className_, methodName,
                0, "ENTER");

            // Both a null array and an empty one give S1CLM0030E before any argument is logged.
            if (args == null || args.Length == 0)
            {
                // コマンドライン引数の指定が無ければエラー
                String errorCode = "S1CLM0030E";
                String errorMessage = (String)Properties.Settings.Default[errorCode];
                S1CLCMLog.error(className_, methodName,
                    1, errorCode, errorMessage);

                throw new S1CLOCException(errorCode, errorMessage);
            }

            // Every argument is traced with its index before any of them is interpreted.
            int argNum = args.Length;
            for (int i = 0; i < argNum; i++)
            {
                string traceMessage
                    = string.Format("コマンドライン引数[{0}]：{1}", i, args[i]);
                S1CLCMLog.trace(className_, methodName,
                    0, traceMessage);
            }

            // The first argument is always taken as the path, even if it looks like an option; for
            // example "/s" alone makes "/s" the file path.
            filePath_ = args[0];

            // オプションの解析
            for (int i = 1; i < argNum; i++)
            {
                string param = args[i];
                // Only exact matches count, so "/s" and "/S" set silent mode while "-s" or
                // "/silent" are ignored without error; repeats are harmless.
                if (param == "/s" || param == "/S")
                {
                    paramSilentMode_ = true;
                }
                else if (param == "/i" || param == "/I")
                {
                    // The flags are set here before any check below, so they stay set on this
                    // object even if one of the later checks throws.
                    paramIgnoreMode_ = true;
                }
            }

            // ファイルパスに、禁止文字が無いかをチェック
            bool isValidPath = S1CLOCMainCtrl.checkPathName(filePath_);

            // A path that S1CLOCMainCtrl.checkPathName rejects gives S1CLM0030E, and the offending
            // path is logged as a second line.
            if (!isValidPath)
            {
                // 禁止文字が含まれる場合
                String errorCode = "S1CLM0030E";
                String errorMessage = (String)Properties.Settings.Default[errorCode];
                S1CLCMLog.error(className_, methodName,
                    2, errorCode, errorMessage);
                S1CLCMLog.error(className_, methodName,
                    2, errorCode, filePath_);
                throw new S1CLOCException(errorCode, errorMessage);
            }

            // A well-formed path to a file that does not exist is reported with its own code,
            // S1CLM0031E.
            if (!File.Exists(filePath_))
            {
                // パラメータファイルが存在しない場合
                String errorCode = "S1CLM0031E";
                String errorMessage = (String)Properties.Settings.Default[errorCode];
                S1CLCMLog.error(className_, methodName,
                    3, errorCode, errorMessage);

                throw new S1CLOCException(errorCode, errorMessage);
            }

            // Example: {"p.xml", "/i"} fails here with S1CLM0030E, while {"p.xml", "/s", "/i"} and
            // {"p.xml", "/S"} pass; the order of the options does not matter.
            if (paramIgnoreMode_ && !paramSilentMode_)
            {
                // 無視モードであるのにも関わらず、サイレント機能はOFFの場合
                String errorCode = "S1CLM0030E";
                String errorMessage
                    = (String)Properties.Settings.Default[errorCode];
                S1CLCMLog.error(className_, methodName,
                    4, errorCode, errorMessage);
                S1CLCMLog.trace(className_, methodName,
                    4, "/iを指定するには、/sの指定がセットで必要です。");
                throw new S1CLOCException(errorCode, errorMessage);
            }

            S1CLCMLog.trace(className_, methodName,
                0, "EXIT");
            // Returns the same path that analyzeParam will load next.
            return this.filePath_;
        }
        #endregion コーマンド引数の可否チェック

        #endregion メソッド

    }
}
