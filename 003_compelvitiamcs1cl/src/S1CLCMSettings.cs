/*
 * Loads string settings into this dictionary from an app.config file kept under the user's roaming
 * application-data folder. The constructor finds or creates the folder and writes the embedded
 * template when the file is missing. It then reads the XML, storing each text node under the name
 * of the element most recently opened. A failure that ends construction is stored in the static
 * S1CLCMSettingsException and rethrown.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Xml;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// 共通クラスの設定管理クラスです。
    /// </summary>
    public class S1CLCMSettings : Dictionary<string, string>
    {
        /// <summary> クラス名 </summary>
        private static String CLASS_NAME = MethodBase.GetCurrentMethod().DeclaringType.Name;

        /// <summary> ログファイルパスのキー </summary>
        public static String KEY_LOG_FILE = "logFile";

        /// <summary> ログレベルのキー </summary>
        public static String KEY_LOG_LEVEL = "logLevel";

        /// <summary> 例外 </summary>
        public static Exception S1CLCMSettingsException = null;

        /// <summary>
        /// app.configがあるフォルダを取得し、
        /// フォルダが無い場合はapp.configも含めて作成し、
        /// 設定ファイルを読み込みます。
        /// </summary>
        /// <param name="asmName">構成ファイルフォルダ（会社名とか）</param>
        /// <param name="dividFolderName">構成ファイルフォルダよりさらに下の階層（バージョンとか）</param>
        public S1CLCMSettings(String asmName, String dividFolderName)
        {
            String methodName = MethodBase.GetCurrentMethod().Name;
            S1CLCMLog.trace(CLASS_NAME, methodName, 0, "ENTER.");
            try
            {
                //構成ファイルフォルダ名
                String parentFolderPath = null;
                // At most two tries: the first uses ApplicationData, asmName, dividFolderName; if
                // creating that throws ArgumentException, the second sees the recorded exception
                // and drops dividFolderName.
                for (int i = 0; i < 2; i++)
                {
                    parentFolderPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), asmName);
                    //構成ファイルフォルダより下の階層
                    if (!String.IsNullOrEmpty(dividFolderName)
                        && S1CLCMSettingsException == null)
                    {
                        // The check reads a static field, so once any instance has recorded an
                        // exception, every later instance also skips the subfolder.
                        parentFolderPath = Path.Combine(parentFolderPath, dividFolderName);
                    }
                    if (Directory.Exists(parentFolderPath))
                    {
                        break;
                    }
                    else
                    {
                        try
                        {
                            Directory.CreateDirectory(parentFolderPath);
                            break;
                        }
                        catch (ArgumentException argex)
                        {
                            S1CLCMSettingsException = argex;
                            // If both tries fail, the null path makes the Path.Combine below
                            // throw, and the outer catch records and rethrows it.
                            parentFolderPath = null;
                        }
                    }
                }

                //構成ファイルパス
                String s1ConfigFile = Path.Combine(parentFolderPath, "app.config");
                //構成ファイルがユーザAppDataフォルダに無い場合は、テンプレートから作成
                if (!File.Exists(s1ConfigFile))
                {
                    // Written only when absent, so an existing file is never overwritten.
                    File.WriteAllText(s1ConfigFile, Properties.Resources.S1CLCMSettingsTemplate, System.Text.Encoding.UTF8);
                }

                //Listへの構成情報格納
                XmlTextReader reader = null;
                try
                {
                    reader = new XmlTextReader(s1ConfigFile);
                    String Tag = null;
                    String Value = null;
                    while (reader.Read())
                    {
                        // Attributes and text-less elements add nothing; an element logLevel
                        // holding the text INFO adds logLevel = INFO. Add throws on a repeated
                        // key, so two text-bearing elements with the same name fail construction.
                        switch (reader.NodeType)
                        {
                            case XmlNodeType.Element:
                                //要素属性
                                Tag = reader.LocalName;
                                break;
                            case XmlNodeType.Text:
                                Value = reader.Value;
                                //要素属性と値をリストに保管
                                this.Add(Tag, Value);
                                break;
                        }
                    }

                }
                finally
                {
                    if (reader != null)
                    {
                        reader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                // throw without an argument keeps the original stack trace.
                S1CLCMSettingsException = ex;
                throw;
            }
            finally
            {
                // Written only when S1CLCMLog.Level is TRACE, whether or not construction
                // succeeded.
                S1CLCMLog.trace(CLASS_NAME, methodName, 0, "EXIT.");
            }
        }
    }
}
