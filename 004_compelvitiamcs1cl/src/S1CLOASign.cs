/*
 * Finds signing certificates on a resident card and in the Windows certificate store, and produces
 * XML signatures over an application document through the ESigAssist object created in the
 * constructor. getCertList and getCertListValidityAll query both locations in turn and filter by
 * an issuer substring; getCertList also filters by validity period. When getCertList is asked for
 * the certificate tied to a login ID, it checks each certificate's subject with DNSplit and
 * IsAccordedByUserID and keeps one winner per comparison key. Both sign overloads first call
 * CreateXmlInfo, which adds references and appends a 署名情報 element to the caller's document, and
 * then have eSig sign it. Public methods report failures as S1CLOAException with a numeric code.
 */
using System;
using System.Collections.Specialized;
using System.Collections;
using System.Xml;
using PelvitiaFFST.ESig;
using System.Security.Cryptography.X509Certificates;
using System.IO;
using System.Text.RegularExpressions;
using System.Globalization;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// 署名クラス
    /// </summary>
    public class S1CLOASign
    {
        /// <summary>
        /// 電子証明書の有効内容
        /// </summary>
        private enum VALIDITY { BEFORE_EFFECTIVE = 0, EFFECTIVE = 1, EXPIRED = 2 }

        /// <summary>
        /// クラス名
        /// </summary>
        private String className_;

        /// <summary>
        /// eSigジョブクラス
        /// </summary>
        private ESigAssist eSig_;

        /// <summary>
        /// 署名情報エレメントのID属性値
        /// </summary>
        private static String SIGNATURE_ID = "Signature";

        /// <summary>
        /// ログインユーザIDキー
        /// </summary>
        private static String KEY_DN_USERID =  "OID.0.9.2342.19200300.100.1.1";

        /// <summary>
        /// 事業所orグループ含む利用者キー
        /// </summary>
        private static String KEY_DN_OU = "OU";

        /// <summary>
        /// 事業所orグループキー
        /// </summary>
        private static String OU_KIND_JIGYOUSHO = "KaigoJigyousho";

        /// <summary>
        /// 代理人 介護支援事業者キー
        /// </summary>
        private static String OU_KIND_DAIRININ = "Dairinin";

        /// <summary>
        /// 代理人 介護支援専門員キー
        /// </summary>
        private static String OU_KIND_DAIRININ_KAIGO = "KaigoDairinin";

        /// <summary>
        /// 職員キー（セキュリティ・モジュール検証用）
        /// </summary>
        private static String OU_KIND_SHOKUIN = "KaigoShokuin";

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public S1CLOASign()
		{
            className_ = this.GetType().Name;
            String logMethodName = "S1CLOASign";
            S1CLCMLog.trace(className_, logMethodName, 0, "ENTER");

            // If ESigAssist cannot be constructed, the failure is wrapped as 537329665, so no
            // instance exists with eSig_ unset.
            try
            {
                // eSigクラスの初期化
                eSig_ = new ESigAssist();
            }
            catch (System.Exception exc)
            {
                S1CLCMLog.error(className_, logMethodName, 1, 537329665L, exc.ToString());
                throw new S1CLOAException(537329665L, S1CLOAErrorManager.GetMessage(
                        537329665L), exc);
            }

            S1CLCMLog.trace(className_, logMethodName, 0, "EIXT");
		}

        /// <summary>
        /// 署名用電子証明書の取得
        /// </summary>
        /// <param name="issuers">発行者(いずれかを含む発行者の証明書を対象とする)</param>
        /// <param name="lastest">UserIDに紐づく証明書を取得する場合はtrue</param>
        /// <param name="userID">ログインユーザID</param>
        public S1CLOACertList getCertList(StringCollection issuers, bool lastest, String userID)
        {
            String logMethodName = "getCertList";
            S1CLCMLog.trace(className_, logMethodName, 0, "ENTER");

            S1CLOACertList list = null;

            try
            {
                // tempCert maps each comparison key from IsAccordedByUserID to the one certificate
                // kept for it, and is used only when lastest is true. cert collects every
                // certificate that passes the location filters, card entries first and store
                // entries after.
                Hashtable tempCert = new Hashtable();
                ArrayList cert = new ArrayList();

                // One condition object serves both queries. Only CertLocation is changed between
                // them, so the SIGNATURE owner setting applies to the store query as well.
                ESigCertCond certCondition = new ESigCertCond();

                // 住基カードから取得することを表す定数
                certCondition.CertLocation = ESigCertCond.CERT_LOCATION.RESIDENT_CARD;
                // 署名用証明書の所有権を持つことを表す定数
                certCondition.CertOwner = ESigCertCond.OWNER.SIGNATURE;

                // 1. 住基カードから証明書一覧を取得する
                ESigCertList resident = null;
                // Each location has its own try. A failure reading the card is logged as a warning
                // and the store is still queried, so the method can return a partial or empty list
                // instead of failing. Certificates added before an exception inside the loop stay
                // in cert.
                try
                {
                    resident = eSig_.GetCertList(certCondition);
                    int numResidentCert = resident.Count;
                    S1CLCMLog.trace(className_, logMethodName, 0, "住基カードの証明書数：" + numResidentCert);
                    for (int i = 0; i < numResidentCert; i++)
                    {
                        ESigCert residentCert = resident.GetCert(i);
                        // With lastest, the validity test is skipped here so that expired
                        // certificates reach the selection below. Otherwise only certificates
                        // inside their validity period at the time of the call are kept.
                        if (lastest || CheckExpirationDate(residentCert) == VALIDITY.EFFECTIVE)
                        {
                            // A null or empty issuers collection turns off issuer filtering.
                            // Otherwise a certificate matches when its Issuer string contains an
                            // entry, ignoring case: the entry ca matches an Issuer of CN=Test CA.
                            // break stops at the first matching entry, so a certificate is added
                            // once even if several entries match.
                            if (issuers != null && issuers.Count > 0)
                            {
                                StringEnumerator e = issuers.GetEnumerator();
                                while (e.MoveNext())
                                {
                                    if (((X509Certificate)residentCert).Issuer.ToLower().Contains(e.Current.ToLower()))
                                    {
                                        cert.Add(residentCert);
                                        break;
                                    }
                                }

                            }
                            else
                            {
                                cert.Add(residentCert);
                            }
                        }
                    }
                }
                catch (System.Exception exc)
                {
                    S1CLCMLog.warn(className_, logMethodName, 0, 0, "住基カードの証明書取得に失敗しました。");
                    S1CLCMLog.warn(className_, logMethodName, 0, 0, exc.ToString());
                }

                // 2.Windowsストアから証明書一覧を取得する
                certCondition.CertLocation = ESigCertCond.CERT_LOCATION.WINDOWS_STORE;

                ESigCertList os = null;
                // A failure here is logged like the card failure, so card certificates already
                // collected are still returned.
                try
                {
                    os = eSig_.GetCertList(certCondition);
                    int numOSCert = os.Count;
                    S1CLCMLog.trace(className_, logMethodName, 0, "Windowsストアの証明書数：" + numOSCert);
                    for (int i = 0; i < numOSCert; i++)
                    {
                        ESigCert osCert = os.GetCert(i);
                        // Same validity rule as for card certificates.
                        if (lastest || CheckExpirationDate(osCert) == VALIDITY.EFFECTIVE)
                        {
                            // Same issuer rule as for card certificates.
                            if (issuers != null && issuers.Count > 0)
                            {
                                StringEnumerator e = issuers.GetEnumerator();
                                while (e.MoveNext())
                                {
                                    if (((X509Certificate)osCert).Issuer.ToLower().Contains(e.Current.ToLower()))
                                    {
                                        cert.Add(osCert);
                                        break;
                                    }
                                }

                            }
                            else
                            {
                                cert.Add(osCert);
                            }
                        }
                    }

                }
                catch (System.Exception exc)
                {
                    S1CLCMLog.warn(className_, logMethodName, 0, 0, "Windowsストアの証明書取得に失敗しました。");
                    S1CLCMLog.warn(className_, logMethodName, 0, 0, exc.ToString());
                }

                // UserIDに紐づく1通だけの証明書を取得
                if (lastest)
                {
                    // Selection by login ID. Certificates that do not match userID are dropped,
                    // certificates not yet effective are ignored, and one certificate survives per
                    // comparison key. comparisonUserid is built only from userID, so every match
                    // shares one key and the result holds at most one certificate.
                    IEnumerator enum1 = cert.GetEnumerator();
                    while (enum1.MoveNext())
                    {
                        ESigCert cert1 = (ESigCert)enum1.Current;
                        String comparisonUserid = "";   // 比較に使ったID
                        if (IsAccordedByUserID(cert1, userID, out comparisonUserid))
                        {
                            // The new certificate's status is taken once here and reused in every
                            // comparison below.
                            VALIDITY validity1 = CheckExpirationDate(cert1);

                            // 有効期間前のものは対象としない
                            if (validity1 != VALIDITY.BEFORE_EFFECTIVE)
                            {
                                // 辞書キーとなる「比較に使ったID」で重複を確認する
                                String dicKey = comparisonUserid;
                                // When the key already holds a certificate: a kept effective
                                // certificate beats a new one that is not effective, and a new
                                // effective certificate replaces a kept one that is not. When both
                                // have the same status, the later expiration date wins, and equal
                                // dates go to the larger serial number.
                                if (tempCert.ContainsKey(dicKey))
                                {
                                    // キーが重複したので残す一通を選択する
                                    ESigCert tempCert1 = (ESigCert)tempCert[dicKey];
                                    // The kept certificate's status is worked out again here,
                                    // because tempCert stores only the certificate and not its
                                    // status.
                                    if (CheckExpirationDate(tempCert1) == VALIDITY.EFFECTIVE)
                                    {
                                        // 元データが有効な証明書であれば、新規データで置き換えない
                                        if (validity1 != VALIDITY.EFFECTIVE)
                                        {
                                            // 新規データのExpiredに評価されたもの等、置き換えない
                                            continue;
                                        }
                                    }
                                    else
                                    {
                                        // 元データが有効証明書ではない場合は、新規データの時期判定をすべき
                                        if (validity1 == VALIDITY.EFFECTIVE)
                                        {
                                            // 元データが有効証明書ではなく、新規データが有効証明書であれば、新規データで置き換える
                                            tempCert.Remove(dicKey);
                                            // The entry is removed and then added, because
                                            // Hashtable.Add alone would throw on the existing key.
                                            tempCert.Add(dicKey, cert1);
                                            // continue skips the date and serial comparison, since
                                            // status has already decided the winner.
                                            continue;
                                        }
                                    }

                                    // 元データ時刻の取出
                                    DateTime dat = DateTime.Parse(((X509Certificate)tempCert1).GetExpirationDateString());
                                    // 新規データ時刻の取出
                                    DateTime day = DateTime.Parse(((X509Certificate)cert1).GetExpirationDateString());
                                    // If the kept certificate expires a year before the new one,
                                    // dat < day and the new one takes the slot. If the kept one
                                    // expires later, nothing changes.
                                    if (dat < day)
                                    {
                                        // 元データと新規データを比べて日付の新しい新規データに置き換える
                                        tempCert.Remove(dicKey);
                                        tempCert.Add(dicKey, cert1);
                                    }
                                    else if (dat == day)
                                    {
                                        // 日付の等しい場合はシリアル番号（16進文字）の大きいのを採択する
                                        String serialNum1 = ((X509Certificate)tempCert1).GetSerialNumberString();
                                        String serialNum2 = ((X509Certificate)cert1).GetSerialNumberString();
                                        // CompareSerialNumber is negative when the kept serial is
                                        // smaller after zero padding. For kept 0F against new 1A,
                                        // 0 sorts before 1, so the new certificate replaces the
                                        // kept one.
                                        if (CompareSerialNumber(serialNum1, serialNum2) < 0)
                                        {
                                            tempCert.Remove(dicKey);
                                            tempCert.Add(dicKey, cert1);
                                        }
                                    }
                                }
                                else
                                {
                                    // 初データをキーとセットする
                                    tempCert.Add(dicKey, cert1);
                                }
                            }
                        }
                    }

                    // Hashtable.Values has no defined order; with at most one entry the order does
                    // not matter.
                    list = new S1CLOACertList(tempCert.Values);
                }
                else
                {
                    // Without lastest, the list holds every certificate that passed the filters,
                    // in card-then-store order.
                    list = new S1CLOACertList(cert);
                }
            }
            catch (S1CLOAException exc)
            {
                // Failures outside the per-location tries, such as during selection by login ID,
                // land here. S1CLOAException from DNSplit is logged and passed on.
                S1CLCMLog.error(className_, logMethodName, 1, exc.Code, exc.ToString());
                throw;
            }
            catch (System.Exception exc)
            {
                // Any other failure, such as a date that DateTime.Parse cannot read during
                // selection, is wrapped as 537001985.
                S1CLCMLog.error(className_, logMethodName, 2, 537001985L, exc.ToString());
                throw new S1CLOAException(537001985L, S1CLOAErrorManager.GetMessage(
                        537001985L), exc);
            }

            S1CLCMLog.trace(className_, logMethodName, 0, "EXIT");
            return list;
        }

        /// <summary>
        /// 署名の作成(添付ファイルあり)
        /// </summary>
        /// <param name="signerCert">署名用電子証明書</param>
        /// <param name="doc">申請書本体XML</param>
        /// <param name="attachFile">添付ファイル</param>
        public byte[] sign(S1CLOACert signerCert, XmlDocument doc, Hashtable attachFile)
        {
            string logMethodName = "sign";
            S1CLCMLog.trace(className_, logMethodName, 0, "ENTER");

            byte[] signature = null;
            ESigXmlInfoEx info = null;

            try
            {
                // eSig準備処理
                info = CreateXmlInfo(signerCert, doc);

                // CreateXmlInfo has already appended the signature element to doc before
                // attachments are processed, so a failure in this loop leaves doc changed.
                // attachFile maps a label to a file path; a null attachFile throws and surfaces as
                // 537001986.
                foreach (String key in attachFile.Keys)
                {
                    ESigContent ec = new ESigContent();
                    String attachFilePath = (String)attachFile[key];
                    // Entries with a null or empty path are skipped silently, so they add no
                    // reference.
                    if (attachFilePath != null && attachFilePath.Length != 0)
                    {
                        // FileInfo only splits the path here and does not check that the file
                        // exists. C:\work\a.pdf gives Uri a.pdf and BaseUri C:\work\ with the
                        // trailing backslash added below.
                        FileInfo file = new FileInfo(attachFilePath);
                        String dirPath = file.DirectoryName + "\\";
                        String fileName = file.Name;
                        ESigReference er = new ESigReference();
                        er.Uri = fileName;
                        er.BaseUri = dirPath;

                        // Each ASCII digit in the key becomes its full-width form, U+FF10 plus the
                        // digit value, and then ファイル becomes 添付書類. The key ファイル12 gives 添付書類１２ and
                        // the attribute value 添付書類１２の署名.
                        Regex regex = new Regex("[0-9]");
                        String numToZen = regex.Replace(key, new MatchEvaluator(
                            delegate(Match m)
                            {
                                return ((char)(0xFF10 + (m.Value[0] - '0'))).ToString();
                            }));
                        numToZen = numToZen.Replace("ファイル", "添付書類");

                        er.AttributeValue = numToZen + "の署名";
                        // Each attachment gets its own ESigContent holding one detached reference,
                        // added to info next to the enveloped content from CreateXmlInfo.
                        ec.SetDetachedInfo(er, null);
                        info.AddContent(ec);
                    }
                }

                // 署名を行い、署名成果物を返却する
                signature = eSig_.SignXMLEx(info);

            }
            catch (S1CLOAException exc)
            {
                // An S1CLOAException, for example from CreateXmlInfo, is logged with its own code
                // and rethrown.
                S1CLCMLog.error(className_, logMethodName, 1, exc.Code, exc.ToString());
                throw;
            }
            catch (System.Exception exc)
            {
                // Other failures, including file or signing errors from eSig, are wrapped as
                // 537001986.
                S1CLCMLog.error(className_, logMethodName, 2, 537001986L, exc.ToString());
                throw new S1CLOAException(537001986L, S1CLOAErrorManager.GetMessage(
                        537001986L), exc);
            }

            S1CLCMLog.trace(className_, logMethodName, 0, "EXIT");
            return signature;
        }

        /// <summary>
		/// 署名の作成（申請書本体のみ）
		/// </summary>
        /// <param name="signerCert">署名用電子証明書</param>
        /// <param name="doc">申請書本体XML</param>
        public byte[] sign(S1CLOACert signerCert, XmlDocument doc)
        {
            string logMethodName = "sign";
            S1CLCMLog.trace(className_, logMethodName, 0, "ENTER");

            byte[] signature = null;
            ESigXmlInfoEx info = null;

            // Works like the attachment overload without detached references: only the
            // whole-document and 申請書情報 references from CreateXmlInfo are signed, and doc still
            // gains the 署名情報 element.
            try
            {
                // eSig準備処理
                info = CreateXmlInfo(signerCert, doc);

                // 署名を行い、署名成果物を返却する
                signature = eSig_.SignXMLEx(info);

            }
            catch (S1CLOAException exc)
            {
                S1CLCMLog.error(className_, logMethodName, 1, exc.Code, exc.ToString());
                throw;
            }
            catch (System.Exception exc)
            {
                // Uses the same error code as the attachment overload, so callers cannot tell the
                // two apart by code.
                S1CLCMLog.error(className_, logMethodName, 2, 537001986L, exc.ToString());
                throw new S1CLOAException(537001986L, S1CLOAErrorManager.GetMessage(
                        537001986L), exc);
            }
            S1CLCMLog.trace(className_, logMethodName, 0, "EXIT");
            return signature;
        }

        /// <summary>
        ///  eSig用のXML情報を作成
        /// </summary>
        /// <param name="signerCert">署名者の電子証明書</param>
        /// <param name="doc">XML情報</param>
        private ESigXmlInfoEx CreateXmlInfo(S1CLOACert signerCert, XmlDocument doc)
        {
            string logMethodName = "CreateXmlInfo";
            S1CLCMLog.trace(className_, logMethodName, 0, "ENTER");

            ESigXmlInfoEx info = null;

            try
            {
                // コンテンツを作成する
                ESigContent ec = new ESigContent();

                // 署名対象の XML をもつ XmlDocument を用意する
                // トランスフォームを行うかどうか（ESigTransform.TRANSFORM.NONE を設定）
                ESigTransform[] et = new ESigTransform[1];
                // A single NONE transform is passed to SetEnvelopedInfo together with every
                // reference built below.
                et[0] = new ESigTransform();
                et[0].Algorithm = ESigTransform.TRANSFORM.NONE;

                ArrayList eRef = new ArrayList();

                // For Enveloped XMLの署名対象単位
                ESigReference er = new ESigReference();
                // As in XML Signature, an empty Uri refers to the whole containing document, so
                // the entire application document is covered in addition to the ID references.
                er.Uri = "";
                er.AttributeValue = "構成管理の署名";
                eRef.Add(er);

                // 申請書情報エレメントのID属性を参照して署名対象に追加する
                // 申請書情報は複数有り得る。
                XmlNodeList nodelist = doc.GetElementsByTagName("申請書情報");
                // Every 申請書情報 element in doc is scanned. An ID attribute is recognised only in the
                // four casings ID, Id, iD and id, and each one found adds a reference such as #A1
                // for Id="A1". All these references share the same attribute text.
                for (int i = 0; i < nodelist.Count; i++)
                {
                    if (nodelist[i].Attributes != null)
                    {
                        for (int j = 0; j < nodelist[i].Attributes.Count; j++)
                        {
                            XmlNode att = nodelist[i].Attributes.Item(j);
                            if (att.Name.Equals("ID") || att.Name.Equals("Id") || att.Name.Equals("iD") || att.Name.Equals("id"))
                            {
                                ESigReference er2 = new ESigReference();
                                er2.Uri = "#" + att.Value;
                                er2.AttributeValue = "申請書情報１の署名";
                                eRef.Add(er2);
                            }
                        }
                    }
                }

                // コンテンツの配置位置を設定
                ESigReference[] rArray = (ESigReference[])eRef.ToArray(typeof(ESigReference));
                // The references are registered while doc does not yet contain the 署名情報 element
                // appended below.
                ec.SetEnvelopedInfo(doc, rArray, et);

                // 署名情報エレメントを作成
                XmlNode signInfo = doc.CreateElement("署名情報");

                // 署名方式エレメントを作成
                XmlNode signType = doc.CreateElement("署名方式");
                // Builds 署名情報 holding 署名方式 with the text XML署名, followed by an empty 署名値.
                XmlText textType = doc.CreateTextNode("XML署名");
                signType.AppendChild(textType);
                signInfo.AppendChild(signType);

                // 署名値エレメントを作成
                XmlNode signData = doc.CreateElement("署名値");
                // 署名値 is left empty here; it is the element handed to ESigXmlInfoEx below.
                signInfo.AppendChild(signData);

                // <documentElement>下に作成した署名情報エレメントを挿入
                doc.DocumentElement.AppendChild(signInfo);

                // 署名値を格納するエレメント
                XmlElement sigValue = (XmlElement)signData;

                // sigValue sits inside doc as the last child of the document element, under 署名情報.
                // signerCert.Cert supplies the signing certificate.
                info = new ESigXmlInfoEx(ec, signerCert.Cert, sigValue);

                // 署名情報エレメントのId属性値
                info.SignatureID = SIGNATURE_ID;

                // 署名アルゴリズム（省略した場合 RSASHA1 が適用される）
                ESigConstants.SIGNATURE_ALGORITHM signAlgorithm = ESigConstants.SIGNATURE_ALGORITHM.RSASHA1;
                // ハッシュアルゴリズム（省略した場合 SHA1 が適用される）
                ESigConstants.DIGEST_ALGORITHM digest = ESigConstants.DIGEST_ALGORITHM.SHA1;
                // The certificate object supplies the signature and digest algorithms, which are
                // then copied onto info.
                signerCert.getSignatureAlgorithm(out signAlgorithm, out digest);
                info.Signature = signAlgorithm;
                info.Digest = digest;
            }
            catch (S1CLOAException)
            {
                // An S1CLOAException passes through without logging here, because the calling sign
                // method logs it.
                throw;
            }
            catch (System.Exception exc)
            {
                // Other failures, such as a doc without a document element, are logged and wrapped
                // as 537001986, the same code the sign methods use.
                S1CLCMLog.error(className_, logMethodName, 1, 537001986L, exc.ToString());
                throw new S1CLOAException(537001986L, S1CLOAErrorManager.GetMessage(
                        537001986L), exc);
            }


            S1CLCMLog.trace(className_, logMethodName, 0, "EXIT");
            return info;
        }

        /// <summary>
        /// シリアル番号を比較する。
        /// 短い方の先頭に0を付与して桁数をそろえ、大文字小文字を区別せずに文字比較を行う。
        /// </summary>
        private int CompareSerialNumber(String serial1, String serial2)
        {
            String logMethodName = "CompareSerialNumber";
            S1CLCMLog.trace(className_, logMethodName, 0, "ENTER");

            // Stays 0 only if both strings compare equal.
            int i = 0;
            try
            {
                // A null serial counts as length 0 and is never padded.
                int t1len = 0;
                if (serial1 != null)
                {
                    t1len = serial1.Length;
                }
                int t2len = 0;
                if (serial2 != null)
                {
                    t2len = serial2.Length;
                }

                // 文字列長を比較して短い方に0を足す
                if (t1len < t2len)
                {
                    // Left-padding with zeros makes character comparison order hex strings by
                    // value. FF and 100 become 0FF and 100, and since 0 sorts before 1 the result
                    // is negative.
                    int len = t2len - t1len;
                    for (int j = 0; j < len; j++)
                    {
                        if (serial1 != null)
                        {
                            serial1 = serial1.Insert(0, "0");
                        }
                    }
                }
                else if (t1len > t2len)
                {
                    int len = t1len - t2len;
                    for (int j = 0; j < len; j++)
                    {
                        if (serial2 != null)
                        {
                            serial2 = serial2.Insert(0, "0");
                        }
                    }
                }
                // Case is ignored, so a and A rank the same. String.Compare ranks null below any
                // string, so a null serial loses to any present one.
                i = String.Compare(serial1, serial2, true);
            }
            finally
            {
                // EXIT is logged even when an exception leaves the method.
                S1CLCMLog.trace(className_, logMethodName, 0, "EXIT");
            }
            return i;
        }

        /// <summary>
        /// 電子証明書の有効期限の妥当性チェック
        /// </summary>
        /// <param name="cert">電子証明書</param>
        private VALIDITY CheckExpirationDate(ESigCert cert)
        {
            String logMethodName = "CheckExpirationDate";
            S1CLCMLog.trace(className_, logMethodName, 0, "ENTER");

            try
            {
                // Gets current time.
                DateTime day = DateTime.UtcNow;

                // Gets expiration
                String edate = ((X509Certificate)cert).GetExpirationDateString();
                // Both dates go through StrToDateTime; if it fails, the exception leaves this
                // method, and the finally still logs EXIT.
                DateTime expiration = this.StrToDateTime(edate);
                // Gets effective
                String esdate = ((X509Certificate)cert).GetEffectiveDateString();

                DateTime effective = this.StrToDateTime(esdate);
                // Expiration is checked first. A moment exactly equal to either bound passes both
                // strict tests and counts as EFFECTIVE.
                if (day > expiration)
                {
                    return VALIDITY.EXPIRED;
                }
                else if (day < effective)
                {
                    return VALIDITY.BEFORE_EFFECTIVE;
                }
            }
            finally
            {
                S1CLCMLog.trace(className_, logMethodName, 0, "EXIT");
            }

            return VALIDITY.EFFECTIVE;
        }

        /// <summary>
        /// 文字列をDateTimeに変換する.
        /// </summary>
        /// <param name="str">文字列</param>
        private DateTime StrToDateTime(String str)
        {
            String logMethodName = "StrToDateTime";
            S1CLCMLog.trace(className_, logMethodName, 0, "ENTER");

            DateTime date;

            try
            {
                // The first attempt uses the current culture.
                date = DateTime.Parse(str);
            }
            catch (Exception exc)
            {
                // ISO8601, RFC822, RFC2822 でない場合に失敗する.
                // NOTE: 2002 08 22 15:52:45 という形式は .NET だと
                //       ParseExact でないと変換できなかった.

                S1CLCMLog.trace(className_, logMethodName, 0, "call DateTime.Parse(string)  error occurred.");
                S1CLCMLog.trace(className_, logMethodName, 0, exc.ToString());

                S1CLCMLog.trace(className_, logMethodName, 0, "call new CultureInfo(string, bool)");
                // ja-JP with useUserOverride false ignores the user's own regional settings, so
                // the second and third attempts use a fixed culture.
                System.Globalization.CultureInfo cultureInfo = new System.Globalization.CultureInfo("ja-JP", false);
                try
                {
                    S1CLCMLog.trace(className_, logMethodName, 0, "call DateTime.Parse(string, CaltureInfo)");
                    date = DateTime.Parse(str, cultureInfo);
                }
                catch (Exception exc2)
                {
                    S1CLCMLog.trace(className_, logMethodName, 0, exc2.ToString());
                    S1CLCMLog.trace(className_, logMethodName, 0, "call DateTime.ParseExact(string, string, CaltureInfo)");
                    // Last fallback for text such as 2002 08 22 15:52:45. If this also fails, its
                    // FormatException leaves the method uncaught.
                    date = DateTime.ParseExact(str, "yyyy MM dd H:mm:ss", cultureInfo);
                }
            }

            S1CLCMLog.trace(className_, logMethodName, 0, "EXIT");

            return date;
        }

        /// <summary>
        /// 証明書情報をDNに基づいて分割し、辞書形式(Hashtable)に格納する
        /// </summary>
        /// <param name="cert">チェック対象の証明書</param>
        private Hashtable DNSplit(ESigCert cert)
        {
            String logMethodName = "DNSplit";
            S1CLCMLog.trace(className_, logMethodName, 0, "ENTER");

            Hashtable kvHashtable = new Hashtable();

            try
            {
                // DNを取得
                string dn = ((X509Certificate)cert).Subject + ",";

                // フラグメント単位で配列に格納
                bool inQuotes = false;                    // 引用符の中にいるかどうかを切り分けるフラグ
                // fl_item_start marks where the current name=value fragment begins. The comma
                // appended to dn makes the last fragment end at a separator like the others.
                int fl_item_start = 0;                              // フラグメント中の項目の開始位置
                // Commas inside double quotes do not split. The quotes only toggle state and stay
                // in the value, so OU=KaigoJigyousho, O="A, B" gives OU -> KaigoJigyousho and O ->
                // "A, B" with its quotes.
                for (int fl_i = 0; fl_i < dn.Length; fl_i++)
                {
                    // フラグメント中の文字を取り出す
                    char wordChar = dn[fl_i];

                    // 引用符の中にいるかどうかを切り分ける
                    if (wordChar == '"')
                    {
                        // 対応する引用符が来たら閉じる
                        if (inQuotes == true)
                        {
                            inQuotes = false;
                        }
                        else
                        {
                            inQuotes = true;
                        }
                    }
                    else if (wordChar == ',' && inQuotes == false)
                    {
                        // カンマが来て、引用符の外にいる場合
                        String[] kv = dn.Substring(fl_item_start, fl_i - fl_item_start).Split(new char[] { '=' });
                        // Only fragments with exactly one = are kept, so a fragment whose value
                        // contains = is left out. Keys and values are trimmed of spaces.
                        if (kv.Length == 2)
                        {
                            // Hashtable.Add throws on a repeated attribute name, such as two OU
                            // entries, and the catch turns that into error 537001989.
                            kvHashtable.Add(kv[0].Trim(), kv[1].Trim());
                        }
                        fl_item_start = fl_i + 1;
                    }
                }
            }
            catch (System.Exception exc)
            {
                long errCode = 537001989L;
                S1CLCMLog.error(className_, logMethodName, 1, errCode, exc.ToString());
                throw new S1CLOAException(errCode, S1CLOAErrorManager.GetMessage(errCode), exc);
            }

            S1CLCMLog.trace(className_, logMethodName, 0, "EXIT");

            return kvHashtable;
        }

        /// <summary>
        /// ログインIDとDNのOUを比較して文字列一致のとれた証明書を取得する
        /// </summary>
        /// <param name="cert">チェック対象の証明書</param>
        /// <returns>一致したかどうか</returns>
        private bool IsAccordedByUserID(ESigCert cert, String userid, out String comparisonUserid)
        {
            String logMethodName = "IsAccordedByUserID";
            S1CLCMLog.trace(className_, logMethodName, 0, "ENTER");

            // C# requires the out value to be set before any return. It stays empty on the
            // early-return paths below.
            comparisonUserid = "";

            // A DNSplit failure reaches the caller as S1CLOAException 537001989.
            Hashtable kvHashtable = DNSplit(cert);
            // Lookups use exact, case-sensitive keys, so an attribute spelled differently in the
            // Subject string is treated as absent.
            String ou = (string)kvHashtable[KEY_DN_OU];
            String dnUserid = (string)kvHashtable[KEY_DN_USERID];   // subject DNに含まれるUserId

            if (ou == null || dnUserid == null)
            {
                // OUまたはユーザIDがないのでチェックできない（エラーではないがマッチは取れないようにしておく）
                S1CLCMLog.trace(className_, logMethodName, 0,
                    String.Format("check-point：0-1"));
                return false;
            }

            // The second character of the login ID picks the rule. J or K compares the last 10
            // characters, D the last 8, and S the two characters from index 2; any other character
            // matches nothing.
            S1CLCMLog.trace(className_, logMethodName, 0,
                        String.Format("login-userid  ：{0}", userid));
            S1CLCMLog.trace(className_, logMethodName, 0,
                        String.Format("subject-userid：{0}", dnUserid));
            S1CLCMLog.trace(className_, logMethodName, 0,
                        String.Format("subject-ou    ：{0}", ou));

            // 比較のための事業所ならば
            if (userid[1].Equals('J') || userid[1].Equals('K'))       // 2文字目が「J」または「K」のとき
            {
                // OUが正しいかチェック
                if (!ou.Equals(OU_KIND_JIGYOUSHO))
                {
                    // ログインIDはOUと一致しない（異なるユーザのもの）
                    S1CLCMLog.trace(className_, logMethodName, 0,
                        String.Format("check-point：1-1"));
                    // For J and K, the OU must equal exactly KaigoJigyousho.
                    return false;
                }
                else
                {
                    // subject DNにあるユーザIDが指定された長さがあるかどうかのチェック
                    // （ログインIDが的外れでアプリケーションエラーにならないように事前チェックしておく）
                    if (dnUserid.Length < 10 || userid.Length < 10)
                    {
                        // 長さが足りないのでチェックできない
                        S1CLCMLog.trace(className_, logMethodName, 0,
                            String.Format("check-point：1-2"));
                        // The length check runs on the login ID before the K rule removes its
                        // hyphen part.
                        return false;
                    }

                    // 「K」である場合は、「-」以降を取り除く
                    if (userid[1].Equals('K'))
                    {
                        // For K, everything from the first hyphen on is dropped before the suffix
                        // is taken. xK0123456789-02 becomes xK0123456789 and compares 0123456789.
                        int i = userid.IndexOf('-');
                        userid = userid.Remove(i);
                        S1CLCMLog.trace(className_, logMethodName, 0,
                        String.Format("login-userid(hyphen exclude)：{0} ", userid));
                    }

                    // ログインIDの右よりの10文字をsubject DNにあるユーザIDの右より10文字と比較
                    comparisonUserid = userid.Substring(userid.Length - 10);
                    // The certificate ID must end with these 10 characters, so extra leading
                    // characters are allowed: AB0123456789 matches 0123456789. comparisonUserid
                    // keeps its value even when this test fails.
                    if (dnUserid.EndsWith(comparisonUserid))
                    {
                        // 合致するので、成功
                        S1CLCMLog.trace(className_, logMethodName, 0,
                            String.Format("check-point：1-3"));
                        return true;
                    }
                }
            }
            // 比較のための代理人ならば
            else if (userid[1].Equals('D'))     // 被保険者番号を含むログインIDのとき
            {
                // OUが正しいかチェック
                if (!ou.Equals(OU_KIND_DAIRININ) && !ou.Equals(OU_KIND_DAIRININ_KAIGO))
                {
                    // ログインIDはOUと一致しない（異なるユーザのもの）
                    S1CLCMLog.trace(className_, logMethodName, 0,
                        String.Format("check-point：2-1"));
                    // Either Dairinin or KaigoDairinin is accepted for D.
                    return false;
                }
                else
                {
                    // subject DNにあるユーザIDが指定された長さがあるかどうかのチェック（ログインIDが的外れでアプリケーションエラーにならないように事前チェックしておく）
                    if (dnUserid.Length < 8 || userid.Length < 8)
                    {
                        // 長さが足りないのでチェックできない
                        S1CLCMLog.trace(className_, logMethodName, 0,
                            String.Format("check-point：2-2"));
                        return false;
                    }

                    // ログインIDの右よりの8文字をsubject DNにあるユーザIDの右より8文字と比較
                    comparisonUserid = userid.Substring(userid.Length - 8);
                    // Same suffix rule with 8 characters: the login ID xD12345678 gives 12345678.
                    if (dnUserid.EndsWith(comparisonUserid))
                    {
                        // 合致するので、成功
                        S1CLCMLog.trace(className_, logMethodName, 0,
                            String.Format("check-point：2-3"));
                        return true;
                    }
                }
            }
            // セキュリティ・モジュール検証のための職員ならば
            else if (userid[1].Equals('S'))         // 都道府県番号を含むログインIDのとき
            {
                // OUが正しいかチェック
                if (!ou.Equals(OU_KIND_SHOKUIN))
                {
                    // ログインIDはOUと一致しない（異なるユーザのもの）
                    S1CLCMLog.trace(className_, logMethodName, 0,
                        String.Format("check-point：3-1"));
                    // For S, only KaigoShokuin is accepted.
                    return false;
                }
                else
                {
                    // subject DNにあるユーザIDが指定された長さがあるかどうかのチェック（ログインIDが的外れでアプリケーションエラーにならないように事前チェックしておく）
                    if (dnUserid.Length < 2 || userid.Length < 4)
                    {
                        // 長さが足りないのでチェックできない
                        S1CLCMLog.trace(className_, logMethodName, 0,
                            String.Format("check-point：3-2"));
                        // A login ID of at least 4 characters keeps Substring(2, 2) in range.
                        return false;
                    }

                    // ログインIDの都道府県番号をsubject DNにあるユーザIDの左より2文字と比較
                    comparisonUserid = userid.Substring(2, 2);
                    // The login ID xS13abc gives 13, which must begin the certificate ID, as in
                    // 13000.
                    if (dnUserid.StartsWith(comparisonUserid))
                    {
                        // 合致するので、成功
                        S1CLCMLog.trace(className_, logMethodName, 0,
                            String.Format("check-point：3-3"));
                        return true;
                    }
                }
            }

            // Reached when the chosen rule's OU and length checks passed but the ID comparison
            // failed, or when the second character selects no rule.
            S1CLCMLog.trace(className_, logMethodName, 0, "EXIT");

            // 合致なし
            return false;
        }

        /// <summary>
        /// 無条件で署名用電子証明書の取得
        /// </summary>
        /// <param name="issuers">発行者(いずれかを含む発行者の証明書を対象とする)</param>
        public S1CLOACertList getCertListValidityAll(StringCollection issuers)
        {
            String logMethodName = "getCertListValidityAll";
            S1CLCMLog.trace(className_, logMethodName, 0, "ENTER");

            S1CLOACertList list = null;

            try
            {
                // Same two-location query and issuer filter as getCertList, but with no validity
                // test and no login-ID selection, so expired and not-yet-effective certificates
                // are listed too.
                ArrayList cert = new ArrayList();

                ESigCertCond certCondition = new ESigCertCond();

                // 住基カードから取得することを表す定数
                certCondition.CertLocation = ESigCertCond.CERT_LOCATION.RESIDENT_CARD;
                // 署名用証明書の所有権を持つことを表す定数
                certCondition.CertOwner = ESigCertCond.OWNER.SIGNATURE;

                // 1. 住基カードから証明書一覧を取得する
                ESigCertList resident = null;
                // A card failure is only logged as a warning, and the store is still queried.
                try
                {
                    resident = eSig_.GetCertList(certCondition);
                    int numResidentCert = resident.Count;
                    S1CLCMLog.trace(className_, logMethodName, 0, "住基カードの証明書数：" + numResidentCert);
                    for (int i = 0; i < numResidentCert; i++)
                    {
                        ESigCert residentCert = resident.GetCert(i);

                        // A null or empty issuers collection lists every certificate found.
                        // Otherwise the first issuer entry found in the Issuer, ignoring case,
                        // adds the certificate once.
                        if (issuers != null && issuers.Count > 0)
                        {
                            StringEnumerator e = issuers.GetEnumerator();
                            while (e.MoveNext())
                            {
                                if (((X509Certificate)residentCert).Issuer.ToLower().Contains(e.Current.ToLower()))
                                {
                                    cert.Add(residentCert);
                                    break;
                                }
                            }

                        }
                        else
                        {
                            cert.Add(residentCert);
                        }
                        
                    }
                }
                catch (System.Exception exc)
                {
                    S1CLCMLog.warn(className_, logMethodName, 0, 0, "住基カードの証明書取得に失敗しました。");
                    S1CLCMLog.warn(className_, logMethodName, 0, 0, exc.ToString());
                }

                // 2.Windowsストアから証明書一覧を取得する
                certCondition.CertLocation = ESigCertCond.CERT_LOCATION.WINDOWS_STORE;

                ESigCertList os = null;
                // A store failure is likewise only a warning, so card results already collected
                // are kept.
                try
                {
                    os = eSig_.GetCertList(certCondition);
                    int numOSCert = os.Count;
                    S1CLCMLog.trace(className_, logMethodName, 0, "Windowsストアの証明書数：" + numOSCert);
                    for (int i = 0; i < numOSCert; i++)
                    {
                        ESigCert osCert = os.GetCert(i);

                        if (issuers != null && issuers.Count > 0)
                        {
                            StringEnumerator e = issuers.GetEnumerator();
                            while (e.MoveNext())
                            {
                                if (((X509Certificate)osCert).Issuer.ToLower().Contains(e.Current.ToLower()))
                                {
                                    cert.Add(osCert);
                                    break;
                                }
                            }

                        }
                        else
                        {
                            cert.Add(osCert);
                        }
                        
                    }

                }
                catch (System.Exception exc)
                {
                    S1CLCMLog.warn(className_, logMethodName, 0, 0, "Windowsストアの証明書取得に失敗しました。");
                    S1CLCMLog.warn(className_, logMethodName, 0, 0, exc.ToString());
                }

                // Certificates appear in card-then-store order. The list is empty when both
                // locations fail or hold nothing.
                list = new S1CLOACertList(cert);
            }
            catch (S1CLOAException exc)
            {
                S1CLCMLog.error(className_, logMethodName, 1, exc.Code, exc.ToString());
                throw;
            }
            catch (System.Exception exc)
            {
                // Only failures outside the per-location tries reach this catch and become
                // 537001985.
                S1CLCMLog.error(className_, logMethodName, 2, 537001985L, exc.ToString());
                throw new S1CLOAException(537001985L, S1CLOAErrorManager.GetMessage(
                        537001985L), exc);
            }

            S1CLCMLog.trace(className_, logMethodName, 0, "EXIT");
            return list;
        }
    }
}
