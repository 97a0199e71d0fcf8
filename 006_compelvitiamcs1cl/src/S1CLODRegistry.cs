/*
 * Registers the .dcps extension in HKEY_CLASSES_ROOT so the shell opens such files with the
 * running executable. AddLinkageOfDCPS writes four keys in order: .dcps pointing to the product
 * name, the product-name key with its description, its shell\open verb, and shell\open\command
 * holding the quoted executable path followed by "%1". CreateSubKey opens a key that already
 * exists, so running the method again overwrites the same default values. On any failure it
 * deletes what was created, logs, shows an error box and returns false; on success it returns
 * true.
 */
using System;
using System.Windows.Forms;
using System.Reflection;
using Microsoft.Win32;

namespace com.pelvitia.mc.s1.cl
{
    class S1CLODRegistry
    {
        /// <summary>
        /// エラーメッセージ出力用フォーマットの定義
        /// </summary>
        private const String MSG_FORMAT = "コード：{0}\r\n{1}";

        /// <summary>
        /// レジストリ操作エラーのログコード
        /// </summary>
        private const long ERR_REGISTRY = 0x45000001L;

        /// <summary>
        /// 自マシンのHKEY_CLASSES_ROOTにDCPSファイルと自プログラムの連携情報を登録する
        /// </summary>
        /// <returns>【true】正常終了、【false】異常終了</returns>
        public bool AddLinkageOfDCPS()
        {
            String className = MethodBase.GetCurrentMethod().DeclaringType.Name;
            String methodName = MethodBase.GetCurrentMethod().Name;

            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "ENTER");

            // 拡張子はDCPS
            String fileExtension = ".dcps";
            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "拡張子：" + fileExtension);

            // コマンドラインは、現在動いている自分自身
            String commandLine = "\"" + Application.ExecutablePath + "\" \"%1\"";
            // The shell replaces %1 with the opened file's path, so opening a file starts this
            // executable with that path as its argument. Both parts are quoted so that paths
            // containing spaces stay one argument each.
            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "コマンドライン：" + commandLine);

            // ファイルタイプは、自分自身の名前
            String fileTypeName = Application.ProductName;
            // The product name links the two keys: the .dcps default value names the type key
            // created below.
            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "ファイルタイプ："  + fileTypeName);

            // ファイルタイプの説明文
            String description = "DCPS File";
            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "ファイルタイプの説明："  + description);

            // 動詞
            String verb = "open";
            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "動詞："  + verb);

            // 動詞の説明文
            String verbDescription = "開く(&O)";
            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START, "動詞の説明："  + verbDescription);

            // レジストリ操作は１回ずつ決まったキーに対して３回ある（失敗したらエラー）
            RegistryKey subkeyDCPS = null;
            RegistryKey subkey = null;

            // Writing under HKEY_CLASSES_ROOT needs write access. A denied or failed write throws
            // and reaches the catch below, just as a null result does.
            try
            {
                // ひとつめ。HKEY_CLASSES_ROOTの下に拡張子のサブキーを作る（既に存在するキー名を指定すると、操作対象のキーとなる）
                subkeyDCPS = Registry.ClassesRoot.CreateSubKey(fileExtension);
                // サブキーが作成されなかったらnullを返す（async3-3人間系の理由で失敗）
                if (subkeyDCPS == null)
                {
                    String errorMessage = String.Format("{0}配下にサブキー({1})を作成することができませんでした。"
                            , Registry.ClassesRoot
                            , fileExtension);
                    // Each failing step logs ERR_REGISTRY plus an offset: +1 for the .dcps key, +2
                    // for the product-name key, +3 for shell\open, +4 for command and +5 for a
                    // rollback failure. For example, a failure on the command key logs 0x45000005.
                    S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, ERR_REGISTRY + 1, errorMessage);
                    throw new Exception(errorMessage);
                }
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, subkeyDCPS.Name + "を作成しました。");
                // その値にファイルタイプを登録する
                subkeyDCPS.SetValue("", fileTypeName);
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, subkeyDCPS.Name + "にファイルタイプを登録しました。");

                // HKEY_CLASSES_ROOTの下にファイルタイプのサブキーを作る
                subkey = Registry.ClassesRoot.CreateSubKey(fileTypeName);
                // サブキーが作成されなかったらnullを返す
                if (subkey == null)
                {
                    String errorMessage = String.Format("{0}配下にサブキー({1})を作成することができませんでした。"
                            , Registry.ClassesRoot
                            , fileTypeName);
                    S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, ERR_REGISTRY + 2, errorMessage);
                    throw new Exception(errorMessage);
                }
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, subkey.Name + "を作成しました。");
                // その値にファイルタイプと説明を登録する
                subkey.SetValue("", description);
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, subkey.Name + "にファイルタイプと説明を登録しました。");

                // ふたつめ。ファイルタイプの(・・・・shell\open)のサブキーを作る
                String preSubkeyName = subkey.Name;
                // subkey is reused for each deeper level, so after this line it refers to
                // shell\open rather than the product-name key.
                subkey = subkey.CreateSubKey(@"shell\" + verb);
                // サブキーが作成されなかったらnullを返す（async3-3人間系の理由で失敗）
                if (subkey == null)
                {
                    String errorMessage = String.Format("{0}配下にサブキー({1})を作成することができませんでした。"
                            , preSubkeyName
                            , @"shell\" + verb);
                    S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, ERR_REGISTRY + 3, errorMessage);
                    throw new Exception(errorMessage);
                }
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, subkey.Name + "を作成しました。");
                // その値に動詞と説明を登録する
                subkey.SetValue("", verbDescription);
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, subkey.Name + "に動詞と説明を登録しました。");

                // みっつめ。動詞の（・・・・shell\open\command）のサブキーを作る
                preSubkeyName = subkey.Name;
                subkey = subkey.CreateSubKey(@"command");
                // サブキーが作成されなかったらnullを返す（async3-3人間系の理由で失敗）
                if (subkey == null)
                {
                    String errorMessage = String.Format("{0}配下にサブキー({1})を作成することができませんでした。"
                            , preSubkeyName
                            , "command");
                    S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, ERR_REGISTRY + 4, errorMessage);
                    throw new Exception(errorMessage);
                }
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, subkey.Name + "を作成しました。");
                // その値にコマンドラインを登録する
                subkey.SetValue("", commandLine);
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING, subkey.Name + "にコマンドラインを登録しました。");
            }
            catch (Exception ex)
            {
                // 登録に失敗したらサブキーを削除する
                try
                {
                    // The .dcps tree is removed once its key was created. The product-name tree is
                    // removed only while subkey is non-null. A failing delete is logged and does
                    // not stop the error report that follows.
                    if (subkeyDCPS != null)
                        Registry.ClassesRoot.DeleteSubKeyTree(fileExtension);

                    if(subkey != null)
                        Registry.ClassesRoot.DeleteSubKeyTree(fileTypeName);
                }
                catch (Exception exRollBack)
                {
                    S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_00, ERR_REGISTRY + 5, "レジストリの回収に失敗しました。");
                    S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_00, ERR_REGISTRY + 5, exRollBack.ToString());
                }

                // [S1CLM3024E] メッセージ表示
                String messageCode = "S1CLM3024E";
                // Regex.Unescape turns escape sequences stored in the setting into real characters
                // before the code is prefixed through MSG_FORMAT.
                String message = String.Format(MSG_FORMAT, messageCode, System.Text.RegularExpressions.Regex.Unescape(Properties.Settings.Default.S1CLM3024E));
                S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_00, ERR_REGISTRY, message);
                S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_00, ERR_REGISTRY, ex.ToString());
                MessageBox.Show(message, Properties.Settings.Default.MsgCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);

                // 異常終了とする
                return false;
            }

            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.END, "EXIT");
            return true;
        }




    }
}
