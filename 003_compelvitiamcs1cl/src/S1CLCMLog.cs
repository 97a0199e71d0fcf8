/*
 * Appends one line per call to a single log file, using static state shared by the whole process.
 * Callers set Level and Path first; trace, warn, error and info each tag the message with a level
 * (warn and error first prepend a code line) and pass it to putLog. putLog drops the message if
 * Level is stricter, otherwise opens the file for append, writes one line and closes it. Until
 * Level is assigned it holds NONE, the enum's first value, so nothing is written.
 */
using System;
using System.IO;
using System.Text;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// ログ。
    /// </summary>
    public class S1CLCMLog
    {
        /// <summary>
        /// ログレベル。
        /// </summary>
        public enum LOG_LEVEL
        {
            /// <summary> NONE。 </summary>
            NONE,
            /// <summary> ERROR。 </summary>
            ERROR,
            /// <summary> WARNING。 </summary>
            WARNING,
            /// <summary> INFO。 </summary>
            INFO,
            /// <summary> TRACE。 </summary>
            TRACE
        }

        /// <summary> ログレベル。 </summary>
        private static LOG_LEVEL level_;

        /// <summary>ログレベル。</summary>
        public static LOG_LEVEL Level
        {
            get
            {
                return level_;
            }
            set
            {
                // Shared by every caller; the new value applies from the next putLog call.
                level_ = value;
            }
        }

        /// <summary> ログファイルパス。 </summary>
        private static string path_;

        /// <summary>ログファイルパス。</summary>
        public static String Path
        {
            get
            {
                return path_;
            }
            set
            {
                // Nothing is checked here; a null or unusable path only shows up in putLog, where
                // the error is swallowed and the message is lost.
                path_ = value;
            }
        }

        /// <summary>
        /// トレースログ情報。
        /// </summary>
        /// <param name="className">クラス名</param>
        /// <param name="methodName">メソッド名</param>
        /// <param name="line">行数</param>
        /// <param name="message">メッセージ</param>
        public static void trace(string className, string methodName, int line, string message)
        {
            // Lowest priority: written only when Level is TRACE.
            putLog(LOG_LEVEL.TRACE, className, methodName, line, message);
        }

        /// <summary>
        /// 警告ログ情報。
        /// </summary>
        /// <param name="className">クラス名</param>
        /// <param name="methodName">メソッド名</param>
        /// <param name="line">行数</param>
        /// <param name="warnCode">警告コード</param>
        /// <param name="message">メッセージ</param>
        public static void warn(string className, string methodName, int line, long warnCode, string message)
        {
            // x8 gives lowercase hexadecimal padded to at least eight digits, so 255 becomes
            // 000000ff and -1 becomes ffffffffffffffff; the code sits on its own line, so one
            // entry spans two lines.
            message = "警告コード:" + warnCode.ToString("x8") + "\r\n" + message;
            putLog(LOG_LEVEL.WARNING, className, methodName, line, message);
        }

        /// <summary>
        /// 警告ログ情報。
        /// </summary>
        /// <param name="className">クラス名</param>
        /// <param name="methodName">メソッド名</param>
        /// <param name="line">行数</param>
        /// <param name="warnCode">警告コード</param>
        /// <param name="message">メッセージ</param>
        public static void warn(string className, string methodName, int line, String warnCode, string message)
        {
            // The string code is inserted as given, without hex formatting.
            message = "警告コード:" + warnCode + "\r\n" + message;
            putLog(LOG_LEVEL.WARNING, className, methodName, line, message);
        }

        /// <summary>
        /// エラーログ情報。
        /// </summary>
        /// <param name="className">クラス名</param>
        /// <param name="methodName">メソッド名</param>
        /// <param name="line">行数</param>
        /// <param name="errorCode">エラーコード</param>
        /// <param name="message">メッセージ</param>
        public static void error(string className, string methodName, int line, long errorCode, string message)
        {
            // Same layout as warn; written at every Level except NONE.
            message = "エラーコード:" + errorCode.ToString("x8") + "\r\n" + message;
            putLog(LOG_LEVEL.ERROR, className, methodName, line, message);
        }

        /// <summary>
        /// エラーログ情報。
        /// </summary>
        /// <param name="className">クラス名</param>
        /// <param name="methodName">メソッド名</param>
        /// <param name="line">行数</param>
        /// <param name="errorCode">エラーコード</param>
        /// <param name="message">メッセージ</param>
        public static void error(string className, string methodName, int line, String errorCode, string message)
        {
            message = "エラーコード:" + errorCode + "\r\n" + message;
            putLog(LOG_LEVEL.ERROR, className, methodName, line, message);
        }

        /// <summary>
        /// 情報ログ。
        /// </summary>
        /// <param name="className">クラス名</param>
        /// <param name="methodName">メソッド名</param>
        /// <param name="line">行数</param>
        /// <param name="message">メッセージ</param>
        public static void info(string className, string methodName, int line, string message)
        {
            // Written when Level is INFO or TRACE.
            putLog(LOG_LEVEL.INFO, className, methodName, line, message);
        }

        /// <summary>
        /// メッセージをログ出力する。
        /// </summary>
        /// <param name="level">レベル</param>
        /// <param name="className">クラス名</param>
        /// <param name="methodName">メソッド名</param>
        /// <param name="line">行数</param>
        /// <param name="message">メッセージ</param>
        public static void putLog(LOG_LEVEL level, string className, string methodName, int line, string message)
        {
            // The chain ranks ERROR < WARNING < INFO < TRACE and returns when the message is more
            // verbose than Level; e.g. with Level WARNING, ERROR and WARNING pass while INFO and
            // TRACE stop here.
            if (level_ == LOG_LEVEL.NONE)
            {
                return;
            }
            else if (level_ == LOG_LEVEL.ERROR
                && (level == LOG_LEVEL.WARNING || level == LOG_LEVEL.INFO || level == LOG_LEVEL.TRACE))
            {
                return;
            }
            else if (level_ == LOG_LEVEL.WARNING
                && (level == LOG_LEVEL.INFO || level == LOG_LEVEL.TRACE))
            {
                return;
            }
            else if (level_ == LOG_LEVEL.INFO
                && level == LOG_LEVEL.TRACE)
            {
                return;
            }

            // A caller passing NONE matches no case, so strLevel stays null and the line is
            // written with an empty level field.
            String strLevel = null;
            switch (level)
            {
                case LOG_LEVEL.ERROR:
                    strLevel = "ERROR";
                    break;
                case LOG_LEVEL.WARNING:
                    strLevel = "WARNING";
                    break;
                case LOG_LEVEL.INFO:
                    strLevel = "INFO";
                    break;
                case LOG_LEVEL.TRACE:
                    strLevel = "TRACE";
                    break;
            }


            FileStream fs = null;
            StreamWriter sw = null;
            try
            {
                //フォルダが存在無い場合には作成する。
                FileInfo logfile = new FileInfo(path_);
                // DirectoryName is the folder part of path_, so a log in a folder that does not
                // exist yet needs no prior setup.
                if (!Directory.Exists(logfile.DirectoryName))
                {
                    Directory.CreateDirectory(logfile.DirectoryName);
                }

                // Append creates the file if absent and otherwise writes after the existing
                // content; the file is reopened on every call, so no handle stays open between
                // entries.
                fs = new FileStream(path_, FileMode.Append);
                sw = new StreamWriter(fs, Encoding.GetEncoding("SHIFT_JIS"));

                // Fields are separated by single spaces: bracketed timestamp, level, class,
                // method, line number, message.
                sw.WriteLine("[" + getTimeStamp() + "] " + strLevel + " " + className + " " + methodName + " " + line + " " + message);
            }
            catch (Exception)
            {
                // Any failure, such as a null Path or an I/O error, ends the call quietly, so a
                // logging problem does not reach the caller.
                return;
            }
            finally
            {
                // Closing the writer flushes its buffered text to the stream; errors while closing
                // are ignored too.
                try
                {
                    sw.Close();
                    fs.Close();
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// タイムスタンプを生成する。
        /// </summary>
        /// <returns>タイムスタンプ(yyyy/MM/dd HH:mm::ss.fff)</returns>
        private static string getTimeStamp()
        {
            // Local time with millisecond precision.
            return DateTime.Now.ToString("yyyy/MM/dd HH:mm::ss.fff");
        }
    }
}
