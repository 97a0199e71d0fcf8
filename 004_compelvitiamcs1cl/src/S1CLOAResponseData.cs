/*
 * Wraps an XML response document and, in the constructor, copies its result fields into private
 * members that read-only properties expose. The constructor stores the document first and then
 * calls analyze. analyze takes the first element named kekkaCode, shousaiCode, errorCode and
 * toutatsuBangou anywhere in the document and copies the text of each. It also turns the element
 * children of the first shousaiJouhou element into a name-to-text Hashtable. A missing element
 * leaves its field null, and any parsing failure leaves the constructor as an S1CLOAException, so
 * no partly read object reaches the caller.
 */
using System;
using System.Collections;
using System.Xml;
using System.Xml.XPath;
using com.pelvitia.mc.s1.cl;

namespace com.pelvitia.mc.s1.cl {

    /// <summary>
    /// 電子申請のレスポンスデータ
    /// </summary>
    public class S1CLOAResponseData
    {
        // メンバ変数
        /// <summary>
        /// 結果コード
        /// </summary>
        private String kekkaCode_;

        /// <summary>
        /// 詳細コード
        /// </summary>
        private String shousaiCode_;

        /// <summary>
        /// 詳細情報
        /// </summary>
        private Hashtable shousaiJouhou_;

        /// <summary>
        /// エラーコード
        /// </summary>
        private String errorCode_;

        /// <summary>
        /// 到達番号
        /// </summary>
        private String toutatsuBangou_;

        /// <summary>
        /// レスポンスデータDOM構造
        /// </summary>
        private XmlDocument responseDoc_;

        /// <summary>
        /// クラス名
        /// </summary>
        private String className_;

        /// <summary>
        /// 電子申請.jp結果表示画面エレメントキー
        /// </summary>
        public const String KEY_SHOUSAI_JOUHOU_YOUSHIKI_SHIKIBETSUSHI = "youshikiShikibetsushi";

        public const String KEY_SHOUSAI_JOUHOU_YOUSHIKI_VERSION = "youshikiVersion";

        public const String KEY_SHOUSAI_JOUHOU_YOUSHIKI_MEISHOU = "youshikiMeishou";

        /// <summary>
        /// 電子申請.jp申請状態エレメントキー
        /// </summary>
        public const String KEY_SHOUSAI_JOUHOU_MESSAGE = "message";

        /// <summary>
        /// 電子申請.jp申請状態エレメントキー
        /// </summary>
        public const String KEY_SHOUSAI_JOUHOU_GAMEN_HTML = "gamenHtml";

        /// <summary>
        /// 電子申請.jp送信呼び出しに関するプロパティ通信欄エレメントキー
        /// </summary>
        public const String KEY_SHOUSAI_JOUHOU_TSUUSHIN_RAN = "tsuushinran";

        /// <summary>
        /// 電子申請.jp送信呼び出しに関するプロパティメールタイトルエレメントキー
        /// </summary>
        public const String KEY_SHOUSAI_JOUHOU_MAIL_TITLE = "mailTitle";

        /// <summary>
        /// 電子申請.jp送信呼び出しに関するプロパティメール本文エレメントキー
        /// </summary>
        public const String KEY_SHOUSAI_JOUHOU_MAIL_HOMBUN = "mailHombun";

        /// <summary>
        /// 改行コード
        /// </summary>
        private const String CRLF = "\r\n";

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="response">レスポンスデータ</param>
        public S1CLOAResponseData(XmlDocument response)
        {
            // Taken from the runtime type, so log lines carry a derived class's name if this class
            // is subclassed.
            className_ = this.GetType().Name;
            String logMethodName = "S1CLOAResponseData";
            S1CLCMLog.trace(className_, logMethodName, 0, "ENTER");

            // The document must be stored before analyze runs, because analyze reads only
            // responseDoc_ and not the parameter.
            try
            {

                // レスポンスデータを格納する
                responseDoc_ = response;

                // 電子申請.jpより返却されたレスポンスを解析する
                analyze();

            }
            catch (S1CLOAException exc)
            {
                // analyze already reports its failures as S1CLOAException, so they are logged
                // again here with their own code and rethrown unchanged.
                S1CLCMLog.error(className_, logMethodName, 1, exc.Code, exc.ToString());
                throw;
            }
            catch (Exception exc)
            {
                // Any other exception, for example one raised before analyze is reached, is logged
                // and wrapped as 537329665, so callers only ever catch S1CLOAException.
                S1CLCMLog.error(className_, logMethodName, 2, 537329665L, exc.ToString());
                throw new S1CLOAException(537329665L, S1CLOAErrorManager.GetMessage(
                        537329665L), exc);
            }
            // Reached only when construction succeeded; the error paths above leave without this
            // trace.
            S1CLCMLog.trace(className_, logMethodName, 0, "EIXT");
        }

        /// <returns>結果コード</returns>
        public String kekkaCode
        {
            get
            {
                return kekkaCode_;
            }
        }

        /// <returns>詳細コード</returns>
        public String shousaiCode
        {
            get
            {
                return shousaiCode_;
            }
        }

        /// <returns>詳細情報</returns>
        public Hashtable shousaiJouhou
        {
            get
            {
                // The same Hashtable instance that analyze built, not a copy. It is null when the
                // response had no shousaiJouhou element or that element had no child nodes.
                return shousaiJouhou_;
            }
        }

        /// <returns>エラーコード</returns>
        public String errorCode
        {
            get
            {
                return errorCode_;
            }
        }

        /// <returns>到達番号</returns>
        public String toutatuBangou
        {
            get
            {
                return toutatsuBangou_;
            }
        }

        /// <summary>
        /// 電子申請.jpからのレスポンスデータ(XML)
        /// </summary>
        /// <returns>電子申請レスポンスXML</returns>
        public XmlDocument ResponseDoc
        {
            get
            {
                // The very XmlDocument passed to the constructor; analyze only reads from it.
                return responseDoc_;
            }
        }

        /// <summary>
        /// 電子申請.jpからのレスポンスを解析し、クラス内にデータを格納する
        /// </summary>
        private void analyze()
        {
            String logMethodName = "analyze";
            S1CLCMLog.trace(className_, logMethodName, 0, "ENTER");

            // Every lookup below searches the whole document by tag name, so a matching element at
            // any depth counts, not just a direct child of the root.
            try
            {

                // 結果コード取得
                XmlElement kekkaCodeElm = (XmlElement)this.responseDoc_.GetElementsByTagName("kekkaCode")[0];
                // The XmlNodeList indexer returns null for an empty list, so a missing kekkaCode
                // leaves kekkaCode_ null instead of throwing. When several elements share the
                // name, only the first one in document order is read.
                if (kekkaCodeElm != null)
                {
                    kekkaCode_ = kekkaCodeElm.InnerText;
                }

                // 詳細コード取得
                XmlElement shousaiCodeElm = (XmlElement)this.responseDoc_.GetElementsByTagName("shousaiCode")[0];
                if (shousaiCodeElm != null)
                {
                    shousaiCode_ = shousaiCodeElm.InnerText;
                }

                // エラーコード
                XmlElement errorCodeElm = (XmlElement)this.responseDoc_.GetElementsByTagName("errorCode")[0];
                if (errorCodeElm != null)
                {
                    errorCode_ = errorCodeElm.InnerText;
                }

                // 到達番号
                XmlElement toutatsuBangouElm = (XmlElement)this.responseDoc_.GetElementsByTagName("toutatsuBangou")[0];
                if (toutatsuBangouElm != null)
                {
                    toutatsuBangou_ = toutatsuBangouElm.InnerText;
                }

                // 詳細情報
                XmlElement shousaiJouhouElm = (XmlElement)this.responseDoc_.GetElementsByTagName("shousaiJouhou")[0];
                // shousaiJouhou_ is created only inside this branch. An element that holds only
                // text has child nodes but no element children, so it yields an empty table rather
                // than null.
                if (shousaiJouhouElm != null && shousaiJouhouElm.HasChildNodes)
                {
                    XmlNodeList NodeList = shousaiJouhouElm.ChildNodes;
                    shousaiJouhou_ = new Hashtable();
                    // The node count is read once before the loop, because the loop does not
                    // change the child list.
                    for (int i = 0, loopEnd = NodeList.Count; i < loopEnd; i++)
                    {
                        // Only element children become entries; text, comment and other node kinds
                        // are skipped. Each key is the element's qualified Name, including any
                        // prefix.
                        if (NodeList[i].NodeType == XmlNodeType.Element)
                        {
                            String k = NodeList[i].Name;
                            // InnerText joins the text of all descendants, so markup nested inside
                            // a detail element is flattened into one string.
                            String v = NodeList[i].InnerText;

                            S1CLCMLog.trace(className_, logMethodName, 0, "テキスト(変換前):\r\n" + v);

                            // 「\n」→改行に変換
                            if (k.Equals(KEY_SHOUSAI_JOUHOU_MESSAGE))
                            {
                                // Applies only to message. The two-character sequence backslash
                                // followed by n is replaced, not a real line feed: a literal a\nb
                                // becomes a, CR LF, b.
                                v = v.Replace("\\n", CRLF);
                            }

                            // 「\n」→CRLFに置換（システムテスト対応）
                            if (k.Equals(KEY_SHOUSAI_JOUHOU_TSUUSHIN_RAN) || k.Equals(KEY_SHOUSAI_JOUHOU_MAIL_HOMBUN))
                            {
                                // For tsuushinran and mailHombun, each real LF character becomes
                                // CR LF, so line1 LF line2 turns into line1 CR LF line2. The keys
                                // of the two branches differ, so at most one replacement runs per
                                // entry.
                                v = v.Replace("\n", CRLF);
                            }

                            S1CLCMLog.trace(className_, logMethodName, 0, "テキスト(変換後):\r\n" + v);

                            // Hashtable.Add throws when the key is already present. Two child
                            // elements with the same name therefore end in the catch below and
                            // surface as error 537329665.
                            shousaiJouhou_.Add(k, v);
                        }
                    }
                }

            }
            catch (System.Exception exc)
            {
                // Every failure inside the parse, including the duplicate-key case, is wrapped as
                // 537329665 here. The constructor then only logs it and rethrows it.
                S1CLCMLog.error(className_, logMethodName, 1, 537329665L, exc.ToString());
                throw new S1CLOAException(537329665L, S1CLOAErrorManager.GetMessage(537329665L), exc);
            }
            S1CLCMLog.trace(className_, logMethodName, 0, "EIXT");
        }
    }
}
