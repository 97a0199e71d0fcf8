/*
 * Builds the 構成管理情報 XML documents for an application or a letter of proxy in memory. buildCommon
 * creates the shared skeleton: a root 構成管理情報 holding one 構成管理 block with 管理情報 and 申請書属性情報.
 * buildApplication and buildLetter each start from that skeleton, load a structure XML file from
 * disk and copy blocks from it under the root. buildApplication also adds a 添付書類属性情報 block listing
 * attachment names and file names, and sets Id attributes on the copied 申請書 block. Failures in the
 * main steps surface as S1CLOAException, with code 537133058 for any error that is not already
 * one.
 */
using System;
using System.Linq;
using System.IO;
using System.Xml;
using System.Collections;

namespace com.pelvitia.mc.s1.cl
{
	/// <summary>
	/// 整備局申請データ作成
	/// </summary>
	public class S1CLOAApplicationData
	{
        /// <summary>			
        /// クラス名称
        /// </summary>	
        private string className_;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public S1CLOAApplicationData()
        {
            // Cached type name used as the class argument of every trace and error log call;
            // GetType returns the runtime type, so a subclass would log under its own name.
            className_ = this.GetType().Name;
        }

        /// <summary>
        /// [申請書節点追加]メソッド
        /// </summary>
        /// <param name="partyCode">関係機関コード</param>
        /// <param name="styleID">様式ID</param>
		/// <param name="styleVL">様式バージョン</param>
        /// <param name="styleName">様式名称</param>
        /// <param name="structureData">申請書構成管理情報XML保存フルパス</param>
        /// <param name="attachFile">添付ファイルリスト</param>
        /// <returns>申請書構成管理情報XML文書</returns>
        /// <remarks>
        /// 自局の申請書構成管理情報文書を作成する。
        /// </remarks>
        public XmlDocument buildApplication(
            string partyCode,
            string styleID,
            string styleVL,
            string styleName,
            string structureData,
            Hashtable attachFile
            )
		{
            string methodName = "buildApplication";

            S1CLCMLog.trace(className_,
                methodName,
                0,
                "ENTER");

            // Stays null until buildCommon succeeds, and is returned only on the success path,
            // since each failure leaves by throwing.
            XmlDocument xml = null;
            // Declared outside the try so that the finally block can close the structure file even
            // when loading or a later step throws.
            System.IO.FileStream fs = null;

            try
            {
                // The skeleton already holds 管理情報 and 申請書属性情報 inside 構成管理, so the attachment block
                // appended to 構成管理 later lands after them.
                xml = buildCommon(
                    partyCode,
                    styleID,
					styleVL,
                    styleName);

                XmlElement elementAttachInfo = xml.CreateElement("添付書類属性情報");

                //添付情報から添附名称と添付情報参照情報をとる
                ArrayList Fuzoku_Meisho_ArrayList = new ArrayList();
                ArrayList Fuzoku_Sansho_ArrayList = new ArrayList();

                // Math.Max makes at least 100 pairs, because the probing loop below indexes
                // positions 0 to 99 whatever attachFile holds. With 3 entries 100 pairs are made;
                // with 120 entries 120 pairs are made, but only the first 100 are probed. A null
                // attachFile throws here and is reported as 537133058.
                int attachfileNum = Math.Max(attachFile.Count, 100);

                for (int i = 0; i < attachfileNum; i++)
                {
                    // Element names carry a 1-based suffix, so index 0 yields 添付書類名称1 and
                    // 添付書類参照情報1, matching the ファイルN keys and 添付書類名N nodes used below.
                    XmlElement fuzokuMeisho = xml.CreateElement(string.Format("添付書類名称{0}", i + 1));
                    XmlElement fuzokuSansho = xml.CreateElement(string.Format("添付書類参照情報{0}", i + 1));
                    Fuzoku_Meisho_ArrayList.Add(fuzokuMeisho);
                    Fuzoku_Sansho_ArrayList.Add(fuzokuSansho);
                }

                //添附名称
                XmlElement[] Fuzoku_Meisho = (XmlElement[])Fuzoku_Meisho_ArrayList.ToArray(typeof(XmlElement));
                //添付情報参照情報
                XmlElement[] Fuzoku_Sansho = (XmlElement[])Fuzoku_Sansho_ArrayList.ToArray(typeof(XmlElement));

                //申請書構成管理XMLを取ってくる
                XmlDocument seikanXml = new XmlDocument();
                // FileMode.Open requires the structure file to exist; a missing file raises an IO
                // exception that the generic handler turns into 537133058.
                fs = new FileStream(structureData, FileMode.Open);
                seikanXml.Load(fs);

                //添付書類名を申請書構成管理XMLから取ってきて、添付ファイルをつける
                for(int i = 0 ;i<100;i++)
                {
                    // Names 1 to 100 are probed one by one and missing numbers are skipped, so
                    // gaps are allowed. Elements exist for every probed number, even when
                    // attachFile has fewer entries.
                    XmlNode node = seikanXml.SelectSingleNode(string.Format("/構成管理情報/申請書/申請書情報/添付書類名/添付書類名{0}", i + 1));
                    // Only numbers present in the structure file get a pair appended; elements
                    // made for absent numbers stay detached from the document.
                    if (node != null)
                    {
                        string ShomeiNameValue = node.InnerText;
                        // The name text comes from the structure file, not from attachFile, so a
                        // name is written even when no file is attached for that number.
                        Fuzoku_Meisho[i].AppendChild(xml.CreateTextNode(ShomeiNameValue));

                        // attachFile is keyed by the strings ファイル1 to ファイル100. A missing key
                        // yields null, and a value that is not a string makes the cast throw,
                        // ending as 537133058.
                        string fileName = (string)attachFile[string.Format("ファイル{0}", i + 1)];
                        // With no file the pair is still appended, but 添付書類参照情報N stays empty, so
                        // the output keeps a slot for every attachment named in the structure
                        // file.
                        if (fileName == null || fileName.Length == 0)
                        {
                            elementAttachInfo.AppendChild(Fuzoku_Meisho[i]);
                            elementAttachInfo.AppendChild(Fuzoku_Sansho[i]);
                        }
                        else
                        {
                            // Only the file name part is kept: C:\work\plan.pdf becomes plan.pdf,
                            // so the directory does not appear in the document.
                            string ShomeiValue = Path.GetFileName(fileName);

                            Fuzoku_Sansho[i].AppendChild(xml.CreateTextNode(ShomeiValue));

                            // Name precedes reference for each number, and numbers are appended in
                            // ascending order, giving 名称1, 参照情報1, 名称2, 参照情報2 and so on.
                            elementAttachInfo.AppendChild(Fuzoku_Meisho[i]);
                            elementAttachInfo.AppendChild(Fuzoku_Sansho[i]);

                        }
                    }
                }

                //管理情報の後へ添付書類属性情報を足す
                xml.SelectSingleNode("/構成管理情報/構成管理").AppendChild(elementAttachInfo);

                XmlElement rootElement = xml.DocumentElement;

                //申請書ブロックの追加
                // The structure file must contain /構成管理情報/申請書, or the import fails and ends as
                // 537133058. The copied block is appended after 構成管理.
                rootElement.AppendChild(xml.ImportNode(seikanXml.SelectSingleNode("/構成管理情報/申請書"), true));

                //申請書ブロックの属性を追加する
                XmlAttribute xmlAttributeShinsei = xml.CreateAttribute("Id");

                xmlAttributeShinsei.Value = "申請書";


                // SelectSingleNode returns the first match. buildCommon creates no 申請書 element, so
                // the first match is the block just imported.
                xml.SelectSingleNode("/構成管理情報/申請書").Attributes.Append(xmlAttributeShinsei);

                XmlAttribute xmlAttributeShinseiInfo = xml.CreateAttribute("Id");

                // This is the same value as the 申請書様式ID text written by buildCommon: styleID 123
                // with styleVL 01 gives S0112301. A null part is concatenated as empty text.
                xmlAttributeShinseiInfo.Value = "S01" + styleID + styleVL;

                // If the imported block has no 申請書情報 child, SelectSingleNode returns null, the
                // Attributes access throws, and the call ends as 537133058.
                xml.SelectSingleNode("/構成管理情報/申請書/申請書情報").Attributes.Append(xmlAttributeShinseiInfo);
                
            }
            catch (S1CLOAException ex)
            {
                // An S1CLOAException from buildCommon has already been logged there. It is logged
                // again here with step 1 and rethrown with its code unchanged.
                S1CLCMLog.error(className_,
                methodName,
                1,
                ex.Code, ex.ToString());
                throw;
    
            }
            catch (Exception ex)
            {
                // Any other exception, such as a failed load, a missing node or a bad cast, is
                // logged with step 2 and wrapped with code 537133058, keeping the original as the
                // inner exception.
                S1CLCMLog.error(className_,
                    methodName,
                    2,
                    537133058L,
                    ex.ToString());

                //端末処理実行エラーが発生
                throw new S1CLOAException(
                    537133058L,
                    S1CLOAErrorManager.GetMessage(
                        537133058L),
                    ex);
            }
            finally
            {
                // Closing runs on both success and failure; fs is still null when the failure came
                // before the file was opened.
                if (fs != null)
                {
                    fs.Close();
                }
            }

            // The EXIT trace is written only on success, because failures leave through the catch
            // blocks.
            S1CLCMLog.trace(className_, 
                methodName, 
                0, 
                "EXIT");

            return xml;
        }

        /// <summary>
        /// [委任状節点追加]メソッド
        /// </summary>
        /// <param name="partyCode">関係機関コード</param>
        /// <param name="styleID">様式ID</param>
		/// <param name="styleVL">様式バージョン</param>
        /// <param name="styleName">様式名称</param>
        /// <param name="structureData">委任状構成管理情報XML保存フルパス</param>
        /// <returns>申請書構成管理情報XML文書</returns>
        /// <remarks>
        /// 自局の委任状構成管理情報文書を作成する。
        /// </remarks>
        public XmlDocument buildLetter(
            string partyCode,
            string styleID,
            string styleVL,
            string styleName,
            string structureData
            )
        {
            string methodName = "buildLetter";

            S1CLCMLog.trace(className_,
                methodName,
                0,
                "ENTER");

            XmlDocument xml = null;
            System.IO.FileStream fs = null;

            try
            {
                xml = buildCommon(
                    partyCode,
                    styleID,
					styleVL,
                    styleName);

                // Whitespace is kept in the loaded structure file, as in the skeleton, so
                // indentation text nodes inside the imported blocks are carried over into the
                // result.
                XmlDocument seikanLetterXml = new XmlDocument();
                //空白を保持する
                seikanLetterXml.PreserveWhitespace = true;

                fs = new FileStream(structureData, FileMode.Open);
                seikanLetterXml.Load(fs);

                XmlNode node;
                XmlNode destNode;

                // Both blocks go directly under the root after 構成管理, 申請書 first and then 委任状.
                // Unlike buildApplication, no attachment block and no Id attributes are added.
                destNode = xml.DocumentElement;

                //申請書ブロックの追加
                node = xml.ImportNode(seikanLetterXml.SelectSingleNode("/構成管理情報/申請書"), true);
                destNode.AppendChild(node);

                //委任状ブロックの追加
                node = xml.ImportNode(seikanLetterXml.SelectSingleNode("/構成管理情報/委任状"), true);
                // Each SelectSingleNode returns only the first matching element, so one 申請書 and
                // one 委任状 are copied even if the file holds more.
                destNode.AppendChild(node);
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
                    537133058L,
                    ex.ToString());

                //端末処理実行エラーが発生
                throw new S1CLOAException(
                    537133058L,
                    S1CLOAErrorManager.GetMessage(
                        537133058L),
                    ex);
            }
            finally
            {
                if (fs != null)
                {
                    fs.Close();
                }
            }

            S1CLCMLog.trace(className_,
                methodName, 
                0, 
                "EXIT");

            return xml;
        }

        /// <summary>
        /// [節点追加(共通)]メソッド
        /// </summary>
        /// <param name="partyCode">関係機関コード</param>
        /// <param name="styleID">様式ID</param>
		/// <param name="styleVL">様式バージョン</param>
        /// <param name="styleName">様式名称</param>
        /// <returns>構成管理情報XML文書</returns>
        /// <remarks>
        /// すべて構成管理情報文書の共通部品(管理情報)を作成する。
        /// </remarks>
        public XmlDocument buildCommon(
            string partyCode,
            string styleID,
            string styleVL,
            string styleName
            )
        {
            string methodName = "buildCommon";

            S1CLCMLog.trace(className_, 
                methodName, 
                0, 
                "ENTER");

            XmlDocument xml = null;

            try
            {

                // A new document is made on each call, so every caller gets a separate document it
                // can extend.
                xml =  new XmlDocument();

                //空白を保持する
                xml.PreserveWhitespace = true;

                XmlElement rootElement =  xml.CreateElement("構成管理情報");

                XmlElement compositeInfoElement = xml.CreateElement("構成管理");

                //構成管理ブロックの追加
                XmlAttribute xmlAttribute = xml.CreateAttribute("Id");
                
                // The 構成管理 element carries Id 構成管理, alongside the Id 申請書 that buildApplication
                // puts on the copied block.
                xmlAttribute.Value = "構成管理";


                compositeInfoElement.Attributes.Append(xmlAttribute);


                XmlElement managementElement;
                XmlElement compLayerElement;
                XmlElement partyIDElement;
                XmlElement procIDElement;
                XmlElement procNameElement;
                XmlElement intoIDElement;
                XmlElement applicationInfElement;
                XmlElement styleIDElement;
                XmlElement styleNameElement;

                //構成管理情報ブロックの追加

                managementElement       = xml.CreateElement("管理情報");
                compLayerElement        = xml.CreateElement("構成管理情報版番号");
                partyIDElement          = xml.CreateElement("受付行政機関ID");
                procIDElement           = xml.CreateElement("手続ID");
                procNameElement         = xml.CreateElement("手続名称");
                intoIDElement           = xml.CreateElement("初回受付番号");
                applicationInfElement   = xml.CreateElement("申請書属性情報");

                //申請書ブロックの追加
                styleIDElement          = xml.CreateElement("申請書様式ID");
                styleNameElement        = xml.CreateElement("申請書様式名称");

                // The version number is fixed at 0001. 手続ID, 手続名称 and 初回受付番号 are appended with no
                // text node, so they serialize as empty elements.
                compLayerElement.AppendChild(xml.CreateTextNode("0001"));
                partyIDElement.AppendChild(xml.CreateTextNode(partyCode));
                // The style ID is S01 followed by styleID and styleVL; buildApplication uses the
                // same pattern for the 申請書情報 Id attribute.
                styleIDElement.AppendChild(xml.CreateTextNode("S01" + styleID + styleVL));
                styleNameElement.AppendChild(xml.CreateTextNode(styleName));

                // Append order fixes the serialized order: inside 構成管理, 管理情報 comes first and then
                // 申請書属性情報, each with its children in the order appended here.
                managementElement.AppendChild(compLayerElement);
                managementElement.AppendChild(partyIDElement);
                managementElement.AppendChild(procIDElement);
                managementElement.AppendChild(procNameElement);
                managementElement.AppendChild(intoIDElement);

                applicationInfElement.AppendChild(styleIDElement);
                applicationInfElement.AppendChild(styleNameElement);

                compositeInfoElement.AppendChild(managementElement);
                compositeInfoElement.AppendChild(applicationInfElement);

                rootElement.AppendChild(compositeInfoElement);

                xml.AppendChild(rootElement);

            }
            catch (Exception ex)
            {
                // Only the generic handler exists here, so any failure is logged with step 1 and
                // rewrapped as 537133058 with the original as the inner exception.
                S1CLCMLog.error(className_, 
                    methodName, 
                    1,
                    537133058L,
                    ex.ToString());

                //端末処理実行エラーが発生
                throw new S1CLOAException(
                    537133058L,
                    S1CLOAErrorManager.GetMessage(
                        537133058L),
                    ex);
            }

            S1CLCMLog.trace(className_, 
                methodName, 
                0, 
                "EXIT");

           return xml;
            
        }
	}
}
