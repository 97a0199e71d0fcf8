/*
 * Extracts every file entry of a zip archive into a target folder and returns how many file
 * entries it handled. ExtractZip opens the archive using a code page from settings to decode entry
 * names. For each entry it checks the destination with IsInsideDirectory before creating any
 * folder or file, asks the user before replacing an existing file, and then writes the entry with
 * overwrite enabled. Failures are logged and turned into S1CLODException, which carries a message
 * code and the text looked up from settings under that code, so callers see a single exception
 * type.
 */
using System;
using System.Text;
using System.IO;
using System.IO.Compression;
using System.Reflection;
using System.Windows.Forms;
using Ionic.Zip;
using ZipFile = Ionic.Zip.ZipFile;

namespace com.pelvitia.mc.s1.cl
{
    //============================================================================
    //  S１オフィス保管ディレクトリ クライアント
    //  .NET Zip　Utility クラス
    //============================================================================
    /// <summary>
    /// DotNetZip を利用したデータ解凍ユーティリティ。<br/>
    /// 例外が発生した場合には、例外をスローします。
    /// </summary>
    internal class S1CLODDotNetZip 
    {
        //------------------------------------------------------------------
        //  定数定義
        //------------------------------------------------------------------
        private const int BUFFER_SIZE = 8192; // バッファサイズ

        /// <summary>
        /// Refreshed from S1CLODProgram.param at the start of every ExtractZip call; protected so
        /// derived classes can read it.
        /// </summary>
        protected bool isSilentMode_ = false; // サイレントモードフラグ 

        //--------------------------------------------------------------------
        // Zipファイルの解凍
        //--------------------------------------------------------------------
        public int ExtractZip(string zipFilePath, string extractDir)
        {
            // Class and method names are read by reflection so that every log line below carries
            // the same tags.
            string CLASS    = MethodBase.GetCurrentMethod().DeclaringType.Name;
            string FUNCTION = MethodBase.GetCurrentMethod().Name;
            S1CLCMLog.trace(CLASS, FUNCTION, 0, "ENTER  zipFilePath="+zipFilePath+"   extractDir="+extractDir);
            // Counts file entries that were written or that the user chose not to overwrite;
            // directory entries are not counted. For example, an archive with three files and one
            // folder, where one overwrite is declined, returns 3.
            int entryNum = 0; // 処理したエントリの件数

            // サイレントモード。
            isSilentMode_ = S1CLODProgram.param.IsSilentMode;

            // Zipファイル解凍
            try
            {
                using (System.IO.MemoryStream ms = new System.IO.MemoryStream())
                {
                    // 使用するWindowsコードページ番号
                    int codePage = Properties.Settings.Default.ZipEncodeCodePage;
                    // Zipを開く
                    using ( ZipFile zip = new ZipFile(zipFilePath, System.Text.Encoding.GetEncoding(codePage)))
                    {
                        S1CLCMLog.trace(CLASS, FUNCTION, 0, "ZipFile name : " + zip.Name +"  entry count=" + zip.Count.ToString() +"  code page="+ codePage.ToString());

                        // Zip内の各ファイルに対する処理
                        foreach (ZipEntry ze in zip)
                        {
                            S1CLCMLog.trace(CLASS, FUNCTION, 0, "ZIPエントリ取得  ZIPエントリ名=" + ze.FileName + "  isDirectory=" + ze.IsDirectory);

                            // ディレクトリは無視
                            if (!ze.IsDirectory)
                            {
                                // ファイル名
                                string loadFileName = System.IO.Path.GetFileName(ze.FileName);
                                // 展開先フォルダ
                                string createDirectory = System.IO.Path.Combine(extractDir, System.IO.Path.GetDirectoryName(ze.FileName));                            
                                // 展開先パス
                                string createPath = System.IO.Path.Combine(createDirectory, loadFileName);

                                // 展開先パスが展開先フォルダ配下であることの確認
                                if (!IsInsideDirectory(extractDir, createPath))
                                {
                                    // Reached when the resolved destination falls outside
                                    // extractDir, for example an entry name that climbs up with
                                    // '..'. Nothing is written for this entry and the whole
                                    // extraction stops, though entries extracted before it stay on
                                    // disk.
                                    string ErrMesg = (string)Properties.Settings.Default["S1CLM3008E"];
                                    S1CLCMLog.error(CLASS, FUNCTION, 8, "S1CLM3008E", ErrMesg);
                                    S1CLCMLog.error(CLASS, FUNCTION, 8, "S1CLM3008E", "ZIPエントリ名=" + ze.FileName + "  展開先パス=" + createPath);
                                    throw new S1CLODException("S1CLM3008E", ErrMesg);
                                }

                                // 展開先フォルダがなければ作る
                                if (!System.IO.Directory.Exists(createDirectory))
                                {
                                    try
                                    {
                                        // Only access and path-length failures are mapped here.
                                        // Any other error from creating the folder falls through
                                        // to the outer handlers.
                                        System.IO.Directory.CreateDirectory(createDirectory);
                                        S1CLCMLog.info(CLASS, FUNCTION, 0, "フォルダを作成しました。\r\n" + createDirectory);
                                    }
                                    catch (System.UnauthorizedAccessException ex)
                                    {
                                        string ErrMesg = (string)Properties.Settings.Default["S1CLM3006E"];
                                        S1CLCMLog.error(CLASS, FUNCTION, 1, "S1CLM3006E", ErrMesg);
                                        S1CLCMLog.error(CLASS, FUNCTION, 1, "S1CLM3006E", ex.ToString());
                                        throw new S1CLODException("S1CLM3006E", ErrMesg);
                                    }
                                    catch (System.IO.PathTooLongException ex)
                                    {
                                        string ErrMesg = (string)Properties.Settings.Default["S1CLM3006E"];
                                        S1CLCMLog.error(CLASS, FUNCTION, 2, "S1CLM3006E", ErrMesg);
                                        S1CLCMLog.error(CLASS, FUNCTION, 2, "S1CLM3006E", ex.ToString());
                                        throw new S1CLODException("S1CLM3006E", ErrMesg);
                                    }
                                }

                                // 出力先にファイルがあるかどうかのチェック
                                if (System.IO.File.Exists(createPath))
                                {
                                    // The message puts the full destination path on its first
                                    // line, followed by the warning text from settings.
                                    string Message = createPath + "\r\n" + (string)Properties.Settings.Default["S1CLM3014W"];
                                    S1CLCMLog.warn(CLASS, FUNCTION, 3, "S1CLM3014W", Message);

                                    // Only an explicit No skips the entry; any other result falls
                                    // through to overwriting the file.
                                    DialogResult confirmResult = S1CLODProgram.DispWarningMsgYesNo("S1CLM3014W", Message, null, true);

                                    // 「いいえ」が選択された場合
                                    if (confirmResult == DialogResult.No)
                                    {
                                        S1CLCMLog.info(CLASS, FUNCTION, 3, "Zip解凍 ファイルの上書きはしませんでした。 " + createPath);
                                        // A declined entry still counts toward the returned total
                                        // even though nothing was written.
                                        entryNum++;
                                        continue; // つぎのZIPエントリ
                                    }
                                }
                                // ファイルを解凍 ※上書き指定
                                try
                                {
                                    // Extract is given extractDir rather than createDirectory
                                    // because the library appends the entry's own relative path.
                                    // Overwrite is forced because any replacement was already
                                    // confirmed above.
                                    ze.Extract(extractDir, ExtractExistingFileAction.OverwriteSilently);
                                }
                                // ファイル解凍 「データ圧縮・解凍機能」エラー時
                                catch (ZipException ex)
                                {
                                    string ErrMesg = (string)Properties.Settings.Default["S1CLM3008E"];
                                    S1CLCMLog.error(CLASS, FUNCTION, 4, "S1CLM3008E", ErrMesg);
                                    S1CLCMLog.error(CLASS, FUNCTION, 4, "S1CLM3008E", ex.ToString());
                                    throw new S1CLODException("S1CLM3008E", ErrMesg);
                                }
                                catch (System.IO.FileNotFoundException ex)
                                {
                                    // This clause must stay ahead of the general Exception clause
                                    // below, which would otherwise catch a missing-file error and
                                    // give it the S1CLM3011E code instead of its own.
                                    string ErrMesg = (string)Properties.Settings.Default["S1CLM3010E"];
                                    S1CLCMLog.error(CLASS, FUNCTION, 5, "S1CLM3010E", ErrMesg);
                                    S1CLCMLog.error(CLASS, FUNCTION, 5, "S1CLM3010E", ex.ToString());
                                    throw new S1CLODException("S1CLM3010E", (string)Properties.Settings.Default["S1CLM3010E"]);
                                }
                                catch (Exception ex)
                                {
                                    string ErrMesg = (string)Properties.Settings.Default["S1CLM3011E"];
                                    S1CLCMLog.error(CLASS, FUNCTION, 6, "S1CLM3011E", ErrMesg);
                                    S1CLCMLog.error(CLASS, FUNCTION, 6, "S1CLM3011E", ex.ToString());
                                    throw new S1CLODException("S1CLM3011E", ErrMesg);
                                }
                                S1CLCMLog.info(CLASS, FUNCTION, 0, "ファイルを保存しました。　         " + createPath);
                                entryNum++; // ZIP ファイル解凍件数 加算

                            } //if (!ze.IsDirectory)
                        } //foreach (ZipEntry ze in zip)
                    } //using ( ZipFile zip 
                } //using (System.IO.MemoryStream

            }// 例外処理
            // ファイル解凍 「データ圧縮・解凍機能」ライブラリエラー
            catch (ZipException ex)
            {
                // Catches library errors raised outside the per-entry handlers, for example while
                // the ZipFile constructor opens the archive.
                string ErrMesg = (string)Properties.Settings.Default["S1CLM3008E"];
                S1CLCMLog.error(CLASS, FUNCTION, 7, "S1CLM3008E", ErrMesg);
                S1CLCMLog.error(CLASS, FUNCTION, 7, "S1CLM3008E", ex.ToString());
                throw new S1CLODException("S1CLM3008E", ErrMesg);
            }
            // ファイル解凍 「データ圧縮・解凍機能」I/Oエラー
            catch (IOException ex)
            {
                // Covers file-system errors raised outside the inner handlers, such as a missing
                // archive file or a folder-creation failure other than access or path length.
                string ErrMesg = (string)Properties.Settings.Default["S1CLM3009E"];
                S1CLCMLog.error(CLASS, FUNCTION, 7, "S1CLM3009E", ErrMesg);
                S1CLCMLog.error(CLASS, FUNCTION, 7, "S1CLM3009E", ex.ToString());
                throw new S1CLODException("S1CLM3009E", ErrMesg);
            }
            // 解凍処理で発生した例外はそのままスロー
            catch (S1CLODException)
            {
                // S1CLODException derives from Exception, not from IOException or ZipException, so
                // exceptions built by the inner handlers reach this clause. They are rethrown with
                // their code intact instead of being rewrapped as S1CLM3010E below.
                throw;
            }
            // ファイル解凍 予期しないエラー
            catch (Exception ex)
            {
                string ErrMesg = (string)Properties.Settings.Default["S1CLM3010E"];
                S1CLCMLog.error(CLASS, FUNCTION, 7, "S1CLM3010E", ErrMesg);
                S1CLCMLog.error(CLASS, FUNCTION, 7, "S1CLM3010E", ex.ToString());
                throw new S1CLODException("S1CLM3010E", ErrMesg);
            }

            S1CLCMLog.trace(CLASS, FUNCTION, 0, "EXIT  entryNum=" + entryNum.ToString());
            return entryNum;
        }

        //--------------------------------------------------------------------
        // パスが基準フォルダ配下にあるかどうかの判定
        //--------------------------------------------------------------------
        private static bool IsInsideDirectory(string baseDir, string path)
        {
            // A null or empty base means the current directory. The base is turned into an
            // absolute path so that relative inputs and '..' segments compare correctly.
            string fullBase = Path.GetFullPath(string.IsNullOrEmpty(baseDir) ? "." : baseDir);
            // The trailing separator stops a sibling folder that shares a prefix from passing:
            // with base C:\out, the path C:\output\a.txt would otherwise match.
            if (!fullBase.EndsWith(Path.DirectorySeparatorChar.ToString()))
            {
                fullBase += Path.DirectorySeparatorChar;
            }
            string fullPath = Path.GetFullPath(path);
            // The comparison is ordinal and case-insensitive. For example, base C:\out\ and path
            // C:\out\sub\..\..\x.txt resolves to C:\x.txt, which does not start with C:\out\, so
            // the result is false.
            return fullPath.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase);
        }
    }
}
