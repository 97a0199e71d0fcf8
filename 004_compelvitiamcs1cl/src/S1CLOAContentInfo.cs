/*
 * Describes one file part to send: a part name, the file path, the file's bytes and a MIME type.
 * One constructor takes the bytes from the caller, and the other reads them from the path. Both
 * derive the extension from the path and look up the MIME type under HKEY_CLASSES_ROOT, falling
 * back to application/octet-stream. Failures are raised as S1CLOAException with code 537329665.
 */
using System;
using System.IO;
using Microsoft.Win32;

namespace com.pelvitia.mc.s1.cl
{
	/// <summary>
	/// API統合用ContentInfo
	/// </summary>
	public class S1CLOAContentInfo
	{
		/// <summary>
		/// ファイル名
		/// </summary>
		private string name_;

        /// <summary>
        /// ファイルパス
        /// </summary>
        private string path_;

        /// <summary>
        /// データ
        /// </summary>
        private byte[] data_;

        /// <summary>
        /// MIMEタイプ
        /// </summary>
        private string type_;

        /// <summary>
        /// ファイル拡張子に対応したMIMEタイプが登録されていない場合のデフォルトのMIMEタイプ
        /// </summary>
        private const string DEFAULT_MIMETYPE = "application/octet-stream";

        /// <summary>
        /// MIMEタイプ取得用キー
        /// </summary>
        private const string CONTENT_TYPE = "Content Type";

        /// <summary>			
        /// クラス名称
        /// </summary>	
        private string className_;



        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="name">ファイル名</param>
        /// <param name="path">ファイルパス</param>
        /// <param name="data">データ</param>
        internal S1CLOAContentInfo(string name, string path, Byte[] data)
        {
            className_ = this.GetType().Name;
            string methodName = "S1CLOAContentInfo";

            S1CLCMLog.trace(className_, 
                methodName, 
                0, 
                "ENTER");

            try
            {

                name_ = name;
                path_ = path;
                // The byte array is stored as given; a null array is accepted here.
                data_ = data;

                //ファイルパスからファイル名を抜き出す
                int sepIndex = path.LastIndexOf("\\");
                // Only a backslash counts as a separator. A path with no backslash, such as
                // plan.pdf or one using forward slashes, gives an empty file name and so an empty
                // extension.
                string fileName = sepIndex >= 0 ? path.Substring(sepIndex + 1) : "";

                //ファイル名から拡張子を抜き出す
                sepIndex = fileName.LastIndexOf(".");
                // The last dot decides: C:\work\a.b.pdf gives the file name a.b.pdf and the
                // extension pdf. A name with no dot gives an empty extension.
                string ext = sepIndex >= 0 ? fileName.Substring(sepIndex + 1) : "";

                //拡張子に対応したＭＩＭＥタイプを、レジストリから取得する
                type_ = getContentType(ext);
            }
            catch (S1CLOAException ex)
            {
                // An S1CLOAException from getContentType has already been logged there; it is
                // logged again with step 1 and rethrown unchanged.
                S1CLCMLog.error(className_, 
                    methodName, 
                    1,
                    ex.Code, ex.ToString());
                throw;

            }
            catch (Exception ex)
            {
                S1CLCMLog.error(className_, 
                        methodName, 
                        2,
                        537329665L,
                        ex.ToString());

                //端末処理実行時に予期しないエラー
                throw new S1CLOAException(
                    537329665L,
                    S1CLOAErrorManager.GetMessage(
                        537329665L), 
                        ex);
            }

            S1CLCMLog.trace(className_, 
                methodName, 
                0, 
                "EIXT");
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="name">ファイル名</param>
        /// <param name="path">ファイルパス</param>
        internal S1CLOAContentInfo(string name, string path)
        {
            className_ = this.GetType().Name;
            string methodName = "S1CLOAContentInfo";

            S1CLCMLog.trace(className_, 
                methodName, 
                0, 
                "ENTER");
            try
            {

                name_ = name;
                path_ = path;
                // The whole file is read into memory at construction. A null path or a missing or
                // unreadable file fails here and is reported as 537329665.
                data_ = File.ReadAllBytes(path);

                //ファイルパスからファイル名を抜き出す
                int sepIndex = path.LastIndexOf("\\");
                string fileName = sepIndex >= 0 ? path.Substring(sepIndex + 1) : "";

                //ファイル名から拡張子を抜き出す
                sepIndex = fileName.LastIndexOf(".");
                string ext = sepIndex >= 0 ? fileName.Substring(sepIndex + 1) : "";

                //拡張子に対応したＭＩＭＥタイプを、レジストリから取得する
                type_ = getContentType(ext);
            }
            catch (S1CLOAException ex)
            {
                S1CLCMLog.error(className_, 
                    methodName, 
                    1,
                    ex.Code, ex.ToString());
                throw;
            }
            catch (Exception ex)
            {
                S1CLCMLog.error(className_, 
                        methodName, 
                        2,
                        537329665L,
                        ex.ToString());

                //端末処理実行時に予期しないエラー
                throw new S1CLOAException(
                    537329665L,
                    S1CLOAErrorManager.GetMessage(
                        537329665L), 
                        ex);
            }

            S1CLCMLog.trace(className_, 
                methodName, 
                0, 
                "EIXT");
        }

        /// <summary>
        /// ファイル名プロパティ
        /// </summary>
        internal string Name
        {
            get { return name_; }
        }

        /// <summary>
        /// ファイルパスプロパティ
        /// </summary>
        internal string Path
        {
            get { return path_; }
        }

        /// <summary>
        /// データプロパティ
        /// </summary>
        internal byte[] Data
        {
            get { return data_; }
        }

        /// <summary>
        /// MIMEタイププロパティ
        /// </summary>
        internal string Type
        {
            get { return type_; }
        }

        /// <summary>
        /// ファイルの拡張子からＭＩＭＥタイプを取得する
        /// </summary>
        /// <param name="ext">ファイル拡張子</param>
        private string getContentType(String ext)
        {
            // Looks up the key HKEY_CLASSES_ROOT\.ext and reads its Content Type value; for pdf
            // the key is .pdf. An empty extension makes the key name a single dot.
            string methodName = "getContentType";
            S1CLCMLog.trace(className_, 
                methodName, 
                0, 
                "ENTER");

            // The default stays in place when the key is absent or its value is missing or empty.
            string type = DEFAULT_MIMETYPE;

            try
            {
                RegistryKey cr = Registry.ClassesRoot.OpenSubKey("." + ext);
                if (cr != null)
                {
                    // A missing value returns the empty default given here, so the fallback
                    // applies. A value that is not a string makes the cast throw, which ends as
                    // 537329665.
                    string mime = (string)cr.GetValue(CONTENT_TYPE, "");

                    if (mime != null && mime.Length != 0)
                    {
                        type = mime;
                    }
                }
            }
            catch (Exception ex)
            {
                S1CLCMLog.error(className_, 
                        methodName, 
                        1,
                        537329665L,
                        ex.ToString());

                //端末処理実行時に予期しないエラー
                throw new S1CLOAException(
                    537329665L,
                    S1CLOAErrorManager.GetMessage(
                        537329665L), 
                        ex);
            }

            S1CLCMLog.trace(className_, 
                methodName, 
                0, 
                "EIXT");
            return type;
        }


	}
}
