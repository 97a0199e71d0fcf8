/*
 * Loads an XML file into a DataSet and turns the first row of its first table into a Hashtable
 * that maps each column name to the path held in that cell. The constructor stores the path and
 * runs analyze at once, so a constructed object is either filled or the constructor has thrown.
 * Every failure leaves as S1CLOCException: S1CLM0010E for a named file that does not exist,
 * S1CLM0009E for everything else. When the XML yields no table, Files stays null rather than
 * empty.
 */
using System;
using System.IO;
using System.Data;
using System.Collections;
using com.pelvitia.mc.s1.cl;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// 添付ファイルリストクラス
    /// </summary>
    public class S1CLOCAtachFileList
    {
        //--- フィールド ------------------------------------------------------
        private string className_;                                               //クラス名保持情報
        private string filePath_;                                                //添付ファイルリスト
        /// <summary>
        /// Stays null when analyze returns early on a file with no tables, so Files can be null
        /// after the constructor succeeds.
        /// </summary>
        private Hashtable files_;                                               //添付ファイル一覧(KeyをTFNAMEに、valueをファイルパスとした)

        //--- メソッド --------------------------------------------------------
        /// <summary>
        /// 添付ファイルリストインスタンス化処理
        /// </summary>
        /// <param name="filePath">添付ファイルリストのパス</param>
        public S1CLOCAtachFileList(string filePath)
        {
            className_ = GetType().Name;
            string METHOD_NAME = "S1CLOCAtachFileList";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");

            try
            {
                filePath_ = filePath;
                analyze();

            }
            catch (S1CLOCException e)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 1, e.Code, e.Message);
                // An S1CLOCException from analyze keeps its own code, such as S1CLM0010E, and is
                // only logged again here; any other exception is replaced by S1CLM0009E below.
                throw;

            }
            catch (Exception)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 2, "S1CLM0009E", (string)Properties.Settings.Default["S1CLM0009E"]);
                throw new S1CLOCException("S1CLM0009E", (string)Properties.Settings.Default["S1CLM0009E"]);
            }

            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EIXT");
        }

        /// <summary>添付ファイル一覧のアクセッサ</summary>
        public Hashtable Files
        {
            get { return files_; }
        }

        /// <summary>添付ファイルリストファイルパスアクセッサ</summary>
        public string FilePath
        {
            get { return filePath_; }
        }


        /// <summary>添付ファイル一覧取得メソッド</summary>
        private void analyze()
        {
            string METHOD_NAME = "analyze";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");

            try
            {
                // XMLデータをDataSetにロード
                DataSet dt = new DataSet();
                // ReadXml infers the tables from the document; only table 0 and its row 0 are read
                // below, so further rows are ignored.
                dt.ReadXml(filePath_);

                // ファイル中に１行もなかったら、添付ファイルなしとして扱う
                if (dt.Tables.Count == 0)
                {
                    S1CLCMLog.trace(className_, METHOD_NAME, 0, "EIXT  添付ファイル　定義 0件");
                    return;
                }

                // DataSetの列数チェック
                if (dt.Tables[0].Columns.Count > 100)
                {
                    // More than 100 columns is rejected, matching the 1 to 100 range later
                    // required of each column's number.
                    S1CLCMLog.error(className_, METHOD_NAME, 1, "S1CLM0009E", (string)Properties.Settings.Default["S1CLM0009E"]);
                    throw new S1CLOCException("S1CLM0009E", (string)Properties.Settings.Default["S1CLM0009E"]);
                }

                // データの取得
                object[] datas = dt.Tables[0].Rows[0].ItemArray;

                // フィールドにデータセット
                files_ = new Hashtable();

                // A table with columns but no rows makes Rows[0] throw before this loop, and the
                // generic catch turns that into S1CLM0009E. Each column is checked for its file
                // first and for its name second, so a missing file is reported even when the name
                // is also bad.
                for (int i = 0; i < dt.Tables[0].Columns.Count; i++)
                {
                    // 指定された添付ファイルが存在しない場合はエラー
                    if (!string.IsNullOrEmpty((string)datas[i]) && !File.Exists((string)datas[i]))
                    {
                        string messageCode = "S1CLM0010E";
                        // Puts the offending path in place of the 【添付ファイル名】 placeholder in the
                        // S1CLM0010E message.
                        string errorMsg = ((string)Properties.Settings.Default[messageCode]).Replace("【添付ファイル名】", (string)datas[i]);
                        S1CLCMLog.error(className_, METHOD_NAME, 3, messageCode, errorMsg);
                        throw new S1CLOCException(messageCode, errorMsg);
                    }

                    string strFileKey = dt.Tables[0].Columns[i].ColumnName;
                    // The number is whatever follows the first four characters of the column name;
                    // for example, a column named ABCD12 gives 12. A name shorter than four
                    // characters, or one with a non-numeric tail, throws and ends as S1CLM0009E.
                    int fileKey = Int32.Parse(strFileKey.Substring(4));
                    if (fileKey > 100 || fileKey < 1)
                    {
                        S1CLCMLog.error(className_, METHOD_NAME, 4, "S1CLM0009E", (string)Properties.Settings.Default["S1CLM0009E"]);
                        S1CLCMLog.error(className_, METHOD_NAME, 4, "S1CLM0009E", strFileKey);
                        throw new S1CLOCException("S1CLM0009E", (string)Properties.Settings.Default["S1CLM0009E"]);
                    }
                    // The key stored is the full column name, not the parsed number, and a cell
                    // holding an empty string is kept as an entry with an empty path.
                    files_.Add(dt.Tables[0].Columns[i].ColumnName, (string)datas[i]);
                }
            }
            catch (S1CLOCException)
            {
                // Already logged where it was thrown, so it passes through unchanged for the
                // constructor to log and rethrow.
                throw;

            }
            catch (Exception)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 5, "S1CLM0009E", (string)Properties.Settings.Default["S1CLM0009E"]);
                throw new S1CLOCException("S1CLM0009E", (string)Properties.Settings.Default["S1CLM0009E"]);
            }

            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EIXT");
        }
    }
}
