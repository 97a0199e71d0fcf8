/*
 * Reads a login user ID, a password and a TRUE/FALSE flag for whether the user ID may be edited,
 * from a file that is decrypted with the given key and parsed as XML. A null or empty path, or a
 * path to a file that does not exist, is not an error: the user ID and password become empty
 * strings and the flag becomes FALSE. analyze maps decryption, parsing and flag problems to
 * S1CLOCException codes. The constructor passes those on unchanged and turns anything else into
 * S1CLM0992E.
 */
using System;
using System.Xml;
using System.IO;
using System.Security.Cryptography;
using com.pelvitia.mc.s1.cl;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// ログイン情報ファイルクラス
    /// </summary>
    class S1CLOCLoginParamFile
    {
        //--- フィールド --------------------------------------------
        private string className_;                                               //クラス名保持情報
        private string userid_;                                                     //ユーザID
        private string password_;                                                   //パスワード
        private string disableUseridEdit_;                           //ユーザＩＤ編集不可フラグ
        
        //--- プロパティ --------------------------------------------
        /// <summary>ユーザID情報のアクセッサ</summary>
        public string UserID
        {
            get { return userid_; }
        }
        /// <summary>パスワードのアクセッサ</summary>
        public string Password
        {
            get { return password_; }
        }
        /// <summary>ユーザID編集不可フラグのアクセッサ</summary>
        public string DisableUseridEdit
        {
            get { return disableUseridEdit_; }
        }

        //キー値要素名
        private static String KEY_USERID = "ユーザID";
        private static String KEY_PASSWORD = "パスワード";
        private static String KEY_DISABLE_USERID_EDIT = "ユーザID編集不可フラグ";

        //--- コンストラクタ ------------------------------------------------------
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public S1CLOCLoginParamFile(string filePath, S1CLOASecretKey key)
        {
            className_ = GetType().Name;
            string METHOD_NAME = "S1CLOCLoginParamFile";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, string.Format("ENTER  filePath={0}", filePath));

            // ログイン情報ファイルが指定されていない場合はユーザID/パスワードをブランクとする
            // また、ユーザID編集不可フラグは「FALSE」とする
            if ((filePath == null) || (filePath.Length == 0))
            {
                S1CLCMLog.info(className_, METHOD_NAME, 0, "ログイン情報ファイル名がnull、または空文字です。");
                userid_ = "";
                password_ = "";
                disableUseridEdit_ = "FALSE";
                return;
            }

            // ログイン情報ファイルが存在しない場合はユーザID/パスワードをブランクとする
            // また、ユーザID編集不可フラグは「FALSE」とする
            if (!File.Exists(filePath))
            {
                // Only a warning is logged; the caller gets an object with empty credentials
                // instead of an exception.
                S1CLCMLog.warn(className_, METHOD_NAME, 0, "", "ログイン情報ファイルが存在しません。ログイン認証画面を表示します。");
                userid_ = "";
                password_ = "";
                disableUseridEdit_ = "FALSE";
                return;
            }

            try
            {
                analyze(filePath, key);
            }
            catch (S1CLOAException oc)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 1, oc.Code, oc.Message);
                // Errors from the decryption library are reported under the general S1CLM0992E,
                // while the specific codes set in analyze are rethrown as they are.
                throw new S1CLOCException("S1CLM0992E", (string)Properties.Settings.Default["S1CLM0992E"]);
            }
            catch (S1CLOCException oc)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 2, oc.Code, oc.Message);
                throw;
            }
            catch (Exception e)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 3, "S1CLM0992E", e.ToString());
                throw new S1CLOCException("S1CLM0992E", (string)Properties.Settings.Default["S1CLM0992E"]);
            }

            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EXIT");
        }

        //--- privateメソッド --------------------------------------------

        /// <summary>解析処理</summary>
        private void analyze(string filePath, S1CLOASecretKey key)
        {
            string METHOD_NAME = "analyze";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");

            Byte[] buf = null;
            MemoryStream ms = null;
            try
            {

                //暗号データの復号化処理
                try
                {
                    // Decryption returns the whole plain file in memory. One specific cipher error
                    // code becomes S1CLM0027E, and every other cipher error becomes S1CLM0028E.
                    buf = new S1CLOACipher().decryptFile(key, filePath);     //第1引数：暗号化キー、第2引数：ログイン情報ファイルPath
                }
                catch (S1CLOAException ex)
                {
                    //暗号化キー不正エラー
                    if (ex.Code == 536936451)
                    {
                        throw new S1CLOCException("S1CLM0027E", (string)Properties.Settings.Default["S1CLM0027E"]);
                    }
                    //ファイルの暗号化読込中エラー
                    else
                    {
                        throw new S1CLOCException("S1CLM0028E", (string)Properties.Settings.Default["S1CLM0028E"]);
                    }
                }
                ms = new MemoryStream(buf, true);
                XmlDocument xDoc = new XmlDocument();
                // Parse errors from Load, like any other exception that is not an S1CLOCException,
                // end as S1CLM0028E in the catch below.
                xDoc.Load(ms);

                // When an element occurs more than once, the last one wins; when it is missing,
                // the field stays null here, unlike the empty string used when there is no file.
                foreach (XmlNode node in xDoc.GetElementsByTagName(KEY_USERID))
                {
                    userid_ = node.InnerText;
                }
                foreach (XmlNode node in xDoc.GetElementsByTagName(KEY_PASSWORD))
                {
                    password_ = node.InnerText;
                }
                foreach (XmlNode node in xDoc.GetElementsByTagName(KEY_DISABLE_USERID_EDIT))
                {
                    disableUseridEdit_ = node.InnerText;
                }
                // A missing or empty flag element defaults to FALSE.
                if ((disableUseridEdit_ == null) || (disableUseridEdit_.Length == 0))
                {
                    disableUseridEdit_ = "FALSE";
                }

                //小文字のtrue/falseも受け入れる
                // ユーザID編集不可フラグ項目値が「TRUE」の場合は「TRUE」、「FALSE」の場合は「FALSE」をここでも「disableUseridEdit_」として保持しておく
                if (String.Compare(disableUseridEdit_, "TRUE", true) == 0)
                {
                    //「TRUE」の場合は「TRUE」を「disableUseridEdit_」として保持しておく
                    disableUseridEdit_ = "TRUE";
                }
                // The comparisons ignore case and normalise the stored value, so "true" becomes
                // "TRUE" and "False" becomes "FALSE"; a value such as "yes" matches neither and is
                // rejected with S1CLM0014E below.
                if (String.Compare(disableUseridEdit_, "FALSE", true) == 0)
                {
                    //「FALSE」の場合は「FALSE」を「disableUseridEdit_」として保持しておく
                    disableUseridEdit_ = "FALSE";
                }
                // ユーザID編集不可フラグ項目値が「TRUE」でも「FALSE」でもない場合
                if ((String.Compare(disableUseridEdit_, "TRUE", true)) != 0 && (String.Compare(disableUseridEdit_, "FALSE", true)) != 0)
                {
                    //「TRUE」でも「FALSE」でもない場合、エラー
                    //「S1CLM0014E=引数に指定された値【{n}】の情報が正しくありません。」
                    throw new S1CLOCException("S1CLM0014E", (string)Properties.Settings.Default["S1CLM0014E"]);
                }

                // The MemoryStream is closed here on success and in each catch before rethrowing.
                ms.Close();
            }
            catch (S1CLOCException ex)
            {
                if (ms != null)
                {
                    ms.Close();
                }
                S1CLCMLog.error(className_, METHOD_NAME, 1, ex.Code, ex.Message);
                // Codes raised above (S1CLM0027E, S1CLM0028E, S1CLM0014E) pass through unchanged
                // after logging.
                throw;
            }
            catch (Exception ex)
            {
                if (ms != null)
                {
                    ms.Close();
                }
                S1CLCMLog.error(className_, METHOD_NAME, 2, "S1CLM0028E", ex.ToString());
                throw new S1CLOCException("S1CLM0028E", (string)Properties.Settings.Default["S1CLM0028E"]);
            }

            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EXIT");
        }

    }
}
