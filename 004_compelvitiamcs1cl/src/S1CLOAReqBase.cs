/*
 * Provides the shared HTTP plumbing for the request classes. getRequestData builds an
 * HttpWebRequest to ServletURL and writes either a form-urlencoded or a multipart POST body. post
 * then sends it, captures the session ID and cookies from the reply, and parses the body as XML
 * into S1CLOAResponseData. The calls must come in that order on one instance, because the body is
 * already written and closed before post reads the response. Session ID, cookies, proxy, timeout
 * and URL live in instance fields, so one object carries its session from request to request, and
 * network failures are logged in detail and rethrown as S1CLOAException.
 */
using System;
using System.Text;
using System.Net;
using System.IO;
using System.Xml;
using System.Collections;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>执行HTTP网络请求的处理基类。</summary>
    public class S1CLOAReqBase
    {
        /// <summary>响应数据的键（処理コード）。</summary>
        public static string KEY_CODE = "処理コード";
        /// <summary>响应数据的键（メッセージ）。</summary>
        public static string KEY_MESSAGE = "メッセージ";

        /* ============== 定数 ==============*/
        /// <summary>回车换行的代码（CRLF）。</summary>
        private const string CRLF = "\r\n";

        /// <summary>请求方法。</summary>
        private const string METHOD = "POST";
        /// <summary>内容类型（x-www-form-urlencoded）。</summary>
        private const string CONTENT_TYPE = "application/x-www-form-urlencoded";
        /// <summary>内容类型（multipart/form-data）。</summary>
        private const string CONTENT_TYPE_MULTIPART = "multipart/form-data; boundary={0}";

        /// <summary>multipart边界字符串（---------------------------）。</summary>
        private const string BOUNDARY = "---------------------------{0}";
        /// <summary>multipart标题部分的格式（input）。</summary>
        private const string PART_INPUT = "--{0}\r\n"
                                        + "Content-Disposition: form-data; name=\"{1}\"\r\n"
                                        + "\r\n";
        /// <summary>multipart标题部分的格式（file）。</summary>
        private const string PART_FILE = "--{0}\r\n"
                                        + "Content-Disposition: form-data; name=\"{1}\"; filename=\"{2}\"\r\n"
                                        + "Content-Type: {3}\r\n"
                                        + "\r\n";

        /// <summary>multipart结束部分格式。</summary>
        private const string PART_END    = "--{0}--\r\n";
        
        /// <summary>返回cookie的键（Set-Cookie）</summary>
        private const string SET_COOKIE = "Set-Cookie";
        /// <summary>会话ID的键（JSESSIONID）。</summary>
        private const string SESSIONID  = "JSESSIONID";
        /// <summary>发送cookie的键（Cookie）。</summary>
        private const string COOKIE     = "Cookie";
	
		/* ============== 変数 ============== */
        /// <summary>
        /// クラス名(クラスのTYPE_NAMEをセットする)
        /// トレース出力用に使用する変数
        /// </summary>
        private string className_ = null;

        /* ============== 属性 ============== */
        /// <summary>会话ID（继承）</summary>
        private string sessionId_ = null;
        /// <summary>
        /// Filled by post from JSESSIONID in Set-Cookie and sent back as a Cookie header by both
        /// getRequestData overloads; setting it lets this object continue a session begun
        /// elsewhere.
        /// </summary>
        public string SessionID
        {
            get { return sessionId_; }
            set { sessionId_ = value; }
        }

        /// <summary>Cookie信息列表（继承）</summary>
        private CookieCollection cookieCollection_ = null;
        /// <summary>
        /// post replaces or extends this collection after every response, and getRequestData copies
        /// it into a fresh CookieContainer for each new request when it is non-null.
        /// </summary>
        public CookieCollection CookieCollection
        {
            get { return cookieCollection_; }
            set { cookieCollection_ = value; }
        }
        
        /// <summary>代理服务器的信息。</summary>
        private WebProxy proxy_ = null;
        /// <summary>
        /// This property can only be written; with the default null, each request keeps
        /// HttpWebRequest's default proxy setting.
        /// </summary>
        public WebProxy Proxy
        {
            set { proxy_ = value; }
        }

        /// <summary>通信タイムアウト時間。</summary>
        private int timeOut_ = 300 * 1000;   // 5min
        /// <summary>
        /// This value is in milliseconds and is copied to HttpWebRequest.Timeout, which bounds both
        /// GetRequestStream and GetResponse.
        /// </summary>
        public int TimeOut
        {
            set { timeOut_ = value; }
        }

        // servletのURLを設定する。
        private string servletUrl_ = null;
        /// <summary>
        /// This must be set before getRequestData, because HttpWebRequest.Create throws on a null
        /// URL and that failure is reported as 537067521.
        /// </summary>
        public string ServletURL
        {
            set { servletUrl_ = value; }
        }

        /* ============== メソッド ============== */

        /// <summary>构造函数。</summary>
        protected internal S1CLOAReqBase()
        {
            className_ = this.GetType().Name;
        }
        
        /// <summary>
        /// UTF-8 encodes the urlencoded body and every multipart header and field value, so the
        /// multipart length sums count UTF-8 bytes.
        /// </summary>
        private Encoding _enc = System.Text.Encoding.UTF8;
        /// <summary>执行HTTP请求的发送。</summary>
        /// <param name="req">检查请求的内容。</param>
        /// <returns>来自服务器的响应数据。</returns>
        protected internal S1CLOAResponseData post(HttpWebRequest req)
        {
            // The body must already have been written by getRequestData; this method only triggers
            // the exchange through GetResponse, harvests the session, traces headers and cookies,
            // and converts the reply text into S1CLOAResponseData.
            string Method = "post";
            S1CLCMLog.trace(className_, Method, 0, "ENTER");

            S1CLOAResponseData resData = null;
            StreamReader reader = null;
            try
            {
                /* クッキー情報がない場合、クッキー領域を作る*/
                if (cookieCollection_ == null)
                {
                    // Without a CookieContainer, HttpWebResponse.Cookies stays empty, so one is
                    // attached when no cookies are held; otherwise getRequestData has already
                    // attached a container filled with them.
                    req.CookieContainer = new CookieContainer();
                }

                /* ポストの実行 */    
                HttpWebResponse response = (HttpWebResponse)req.GetResponse();

                // Set-Cookie is parsed by hand to find JSESSIONID: it is split on semicolons, and
                // each piece is trimmed of leading spaces and split at the first '=' only.
                // Example: "JSESSIONID=ab=c; Path=/x" yields the value "ab=c".
                if (response.GetResponseHeader(SET_COOKIE) != null
                    && response.GetResponseHeader(SET_COOKIE).Length != 0)
                {
                    string cookie = response.GetResponseHeader(SET_COOKIE);
                    if (cookie != null && cookie.Length != 0)
                    {
                        string[] cookieKeys = cookie.Split(";".ToCharArray());
                        foreach (string keyVal in cookieKeys)
                        {
                            string[] kv = keyVal.TrimStart(" ".ToCharArray()).Split("=".ToCharArray(), 2);
                            /* セションIDをリクエストをセットする */
                            if (kv[0].Equals(SESSIONID))
                            {
                                S1CLCMLog.trace(className_, Method, 0, "セションID=" + (this.sessionId_ != null ? "***" : null) + " -> ***");
                                // The first JSESSIONID found replaces any earlier session ID, and
                                // the trace shows only *** in place of either value.
                                this.sessionId_ = kv[1];
                                break;
                            }
                        }
                    }
                }

                // Response cookies are traced by name only, never by value.
                if (response != null
                    && response.Cookies != null
                    && response.Cookies.Count > 0)
                {
                    for (int i = 0; i < response.Cookies.Count; i++)
                    {
                        S1CLCMLog.trace(className_, Method, 0, "resCookie[" + i.ToString() + "] : "
                            + (response.Cookies[i] != null ? response.Cookies[i].Name : null));
                    }
                }
                else
                {
                    S1CLCMLog.trace(className_, Method, 0, "resCookie : null");
                }
                /* レスポンスヘッダの取得 */
			    string [] resHeaderKeys = response.Headers.AllKeys;
			    // Each header value is traced on its own line, so a header with several values
			    // produces several lines.
			    if (resHeaderKeys != null && resHeaderKeys.Length != 0)
			    {
				    for (int i = 0; i < resHeaderKeys.Length; i++)
				    {
					    string [] resHeaderVal = response.Headers.GetValues(resHeaderKeys[i]);
					    if (resHeaderVal != null && resHeaderVal.Length != 0)
					    {
						    for (int j = 0; j < resHeaderVal.Length; j++)
						    {
							    S1CLCMLog.trace(className_, Method, 0, "resHeaders : " + resHeaderKeys[i] + ", " + resHeaderVal[j]);
						    }
					    }
					    else
					    {
						    S1CLCMLog.trace(className_, Method, 0, "resHeaders : " + resHeaderKeys[i] + ", null");
					    }
				    }
			    }
			    else
			    {
				    S1CLCMLog.trace(className_, Method, 0, "resHeaders : null, null");
			    }

                /* CookieContainer情報の更新 */
                if (cookieCollection_ == null || cookieCollection_.Count <= 0)
                {   
                    // An empty or missing collection is replaced by the response's collection
                    // object itself; otherwise the new cookies are added to the held ones.
                    cookieCollection_ = response.Cookies;
                }
                else
                {
                    cookieCollection_.Add(response.Cookies);
                }

			    if (cookieCollection_ != null && cookieCollection_.Count > 0)
			    {
				    for (int i = 0; i < cookieCollection_.Count; i++)
				    {
					    S1CLCMLog.trace(className_, Method, 0, "CookieCollection[" + i.ToString() + "] : "
						    + (cookieCollection_[i] != null ? cookieCollection_[i].Name : null));
				    }
			    }
			    else
			    {
				    S1CLCMLog.trace(className_, Method, 0, "CookieCollection : null");
			    }

                /* レスポンスの取得 */
                reader = new StreamReader(response.GetResponseStream());
                XmlDocument xmlDoc = new XmlDocument();
                // A null XmlResolver stops LoadXml from fetching external DTDs or entities named
                // in the server's reply.
                xmlDoc.XmlResolver = null;

                // StreamReader(Stream) decodes as UTF-8 with byte-order-mark detection and ignores
                // any charset in Content-Type.
                string txt = reader.ReadToEnd();

                // nbspを、空白に変換しておく(無いとXML読み込みで、例外発生)
                S1CLCMLog.trace(className_, Method, 0, "レスポンスデータ(変換前):\r\n" + txt);
                // &nbsp; is an HTML entity that XML does not define, and LoadXml would throw on
                // it; it is replaced with a space first.
                txt = txt.Replace("&nbsp;", " ");
                S1CLCMLog.trace(className_, Method, 0, "レスポンスデータ(変換後):\r\n" + txt);

                /* XML形式で検索 */
                xmlDoc.LoadXml(txt);

                /* ResponseDataを作成する */
                resData = new S1CLOAResponseData(xmlDoc);
            }
            catch (S1CLOAException ex)
            {
                // An S1CLOAException raised inside keeps its own code and is only logged before
                // being rethrown.
                S1CLCMLog.error(className_, Method, 1, 
                    ex.Code, ex.ToString());
                throw;
            }
            catch (Exception ex)
            {
                // A proxy 407 gets its own code, 537067522, while every other failure becomes
                // 537067521, including other HTTP error statuses, timeouts and XmlException from
                // malformed reply text.
                if (ex is WebException)
                {
                    // proxyAuth is worked out before OutputWebException is called, because that
                    // method closes ex.Response once it has logged it.
                    bool proxyAuth = ((WebException)ex).Status.Equals(WebExceptionStatus.ProtocolError)
				        && ((HttpWebResponse)(((WebException)ex).Response)).StatusCode == HttpStatusCode.ProxyAuthenticationRequired;
                    OutputWebException((WebException)ex);

                    if (proxyAuth)
				    {
                        S1CLCMLog.error(className_, Method, 2, 
                            537067522L, ex.ToString());
                        throw new S1CLOAException(537067522L,
						    S1CLOAErrorManager.GetMessage(537067522L), ex);
				    }
                }

                // When the cause is a SocketException, its error codes are logged too before the
                // exception is wrapped.
                Exception inner = ex.InnerException;
                if (inner is System.Net.Sockets.SocketException)
                {
                    OutputSocketException((System.Net.Sockets.SocketException)inner);
                }

                S1CLCMLog.error(className_, Method, 2, 
                    537067521L, ex.ToString());
                throw new S1CLOAException(537067521L, 
                    S1CLOAErrorManager.GetMessage(537067521L), ex);
            }
            finally
            {
                // Closing the reader in finally also closes the response stream it wraps, on
                // success and failure alike.
                if (reader != null)
                {
                    reader.Close();
                }
            }

            S1CLCMLog.trace(className_, Method, 0, "EIXT");
            return resData;
        }

        /// <summary>创建请求的内容（POST方法/application/x-www-form-urlencoded）。</summary>
        /// <param name="param">请求的项目（参数）。</param>
        /// <param name="req">HttpWebRequest的实例。</param>
        protected internal void getRequestData(Hashtable param, out HttpWebRequest req)
        {
            // Creates the request and writes its entire body, so the caller's next step is post
            // with the returned req. req is assigned only on success, and on failure the method
            // throws.
            string Method = "getRequestData";
            S1CLCMLog.trace(className_, Method, 0, "ENTER");

            HttpWebRequest webreq = null;
            Stream reqStream = null;
            try
            {            
                /* リクエストデータ */
                ArrayList paramList = new ArrayList();
                // Each key and value is percent-encoded with Uri.EscapeDataString and the pairs
                // are joined with '&'. Example: userId with "a b&c" becomes "userId=a%20b%26c".
                // Values are cast to string, so a non-string value throws InvalidCastException and
                // a null value throws in EscapeDataString.
                foreach (string key in param.Keys)
                {
                    paramList.Add(Uri.EscapeDataString(key) 
                        + "=" + Uri.EscapeDataString((string)param[key]));
                }

                string[] paramArr = (string[])paramList.ToArray(typeof(string));
                string strPostData = string.Join("&", paramArr);

                // The body bytes are produced before the request exists, so a bad parameter fails
                // before any connection is attempted.
                Byte[] btPostData = _enc.GetBytes(strPostData);

                // DefaultCachePolicy is a static, process-wide setting, so this assignment affects
                // every HttpWebRequest created afterwards in the process.
                HttpWebRequest.DefaultCachePolicy
                    = new System.Net.Cache.HttpRequestCachePolicy(System.Net.Cache.HttpRequestCacheLevel.Default);

                // Runs before each request is created, so whatever protocol setting it applies is
                // in place before the connection is opened.
                S1CLOAWebSecProtocol.setTlsProtocol();
                webreq = (HttpWebRequest)HttpWebRequest.Create(servletUrl_);
                S1CLCMLog.trace(className_, Method, 0, "ServletURL : " + servletUrl_);
                S1CLCMLog.trace(className_, Method, 0, "SessionID  : " + (sessionId_ != null ? "***" : null));

                // The proxy address and bypass list are traced whenever a proxy is applied.
                if (proxy_ != null)
                {
                    webreq.Proxy = proxy_;
                    OutputProxyInfo(proxy_);
                }
                webreq.Method = METHOD;
                webreq.ContentType = CONTENT_TYPE;
                
                /* HTTPのバージョンの指定 */
                webreq.ProtocolVersion = HttpVersion.Version11;
                S1CLCMLog.trace(className_, Method, 0, "ProtocolVersion:" + webreq.ProtocolVersion.ToString());

                /* HTTP KEEP-ALIVEを有効にする */
                webreq.KeepAlive = true;
                S1CLCMLog.trace(className_, Method, 0, "KeepAlive:" + webreq.KeepAlive.ToString());

                webreq.Timeout = timeOut_;

                // The saved session ID is set directly as the Cookie header, separately from the
                // cookie container filled below.
                if (sessionId_ != null)
                {
                    webreq.Headers.Set(COOKIE, SESSIONID + "=" + sessionId_);
                }

                // A new container is built from the held cookies for every request; the traced
                // count covers only the cookies that match servletUrl_, as a check on what will be
                // sent.
                if (cookieCollection_ != null)
                {
                    webreq.CookieContainer = new CookieContainer();
                    webreq.CookieContainer.Add(cookieCollection_);

			        /* 送信Cookieの取得確認 */
                    if (servletUrl_ != null)
                    {
                        Uri d_uri = new Uri(servletUrl_);
				        CookieCollection webreqCookies = webreq.CookieContainer.GetCookies(d_uri);
				        S1CLCMLog.trace(className_, Method, 0, "webreqCookies : " + webreqCookies.Count.ToString());
                    }                
			    }
			    else
			    {
				    S1CLCMLog.trace(className_, Method, 0, "webreqCookies : null");
			    }

                /* リクエストの作成 */
                reqStream = webreq.GetRequestStream();
                if (btPostData != null)
                {  
                    reqStream.Write(btPostData, 0, btPostData.Length);
                }

                req = webreq;
            }
            catch (S1CLOAException ex)
            {
                S1CLCMLog.error(className_, Method, 1, 
                    ex.Code, ex.ToString());
                throw;
            }
            catch (Exception ex)
            {
                // Codes are mapped as in post: a proxy 407 becomes 537067522 and everything else
                // becomes 537067521.
                if (ex is WebException)
                {
                    bool proxyAuth = ((WebException)ex).Status.Equals(WebExceptionStatus.ProtocolError)
				        && ((HttpWebResponse)(((WebException)ex).Response)).StatusCode == HttpStatusCode.ProxyAuthenticationRequired;
                    OutputWebException((WebException)ex);

                    if (proxyAuth)
				    {
                        S1CLCMLog.error(className_, Method, 2, 
                            537067522L, ex.ToString());
                        throw new S1CLOAException(537067522L,
						    S1CLOAErrorManager.GetMessage(537067522L), ex);
				    }
                }

                Exception inner = ex.InnerException;
                if (inner is System.Net.Sockets.SocketException)
                {
                    OutputSocketException((System.Net.Sockets.SocketException)inner);
                }

                S1CLCMLog.error(className_, Method, 2, 
                    537067521L, ex.ToString());
                throw new S1CLOAException(537067521L, 
                    S1CLOAErrorManager.GetMessage(537067521L), ex);
            }
            finally
            {
                // Closing the request stream finishes the body; if this method threw, post must
                // not be called, because req was never assigned.
                if (reqStream != null)
                {
                    reqStream.Close();
                }
            }
            
            S1CLCMLog.trace(className_, Method, 0, "EXIT");
        }

        /// <summary>创建请求的内容（POST方法/multipart/form-data）。</summary>
        /// <param name="param">要发送的项目()</param>
        /// <param name="contents">要发送的文件</param>
        /// <param name="req">HttpWebRequest实例</param>
        /// <param name="bodyList">请求部分列表</param>
        protected internal void getRequestData(Hashtable param,
                S1CLOAContentInfo[] contents, out HttpWebRequest req,
                out S1CLOAMultiPartData[] bodyList)
        {
            // Builds a multipart/form-data POST with one part per form field, then one part per
            // file, then the closing boundary. bodyList returns the parts that were sent, but
            // every part's DataStream is closed before this method returns.
            string Method = "getRequestData";
            S1CLCMLog.trace(className_, Method, 0, "ENTER");

            HttpWebRequest webreq = null;
            Stream reqStream = null;

            try
            {
                /* リクエストデータ */
                
                // マルチパートデータ
                string boundary = string.Format(
                    BOUNDARY, DateTime.Now.Ticks.ToString("x"));


                // boundary above is a fixed dash prefix followed by DateTime.Now.Ticks in hex,
                // which is also placed in the Content-Type header so the server can split the
                // parts.
                ArrayList bodyArray = new ArrayList();
                // length collects the exact byte size of the body so ContentLength can be set
                // before writing. Each part adds header, data and CRLF, and the end marker is
                // added once. Example: field a with value "xy" adds the UTF-8 length of its
                // PART_INPUT header plus 2 plus 2.
                long length = 0;
                // Form fields are written first, in Hashtable order, and files follow in array
                // order.
                foreach (string key in param.Keys)
                {
                    S1CLOAMultiPartData body = new S1CLOAMultiPartData();
                    // 送信用ヘッダ部
                    body.HeaderBytes = _enc.GetBytes(
                        string.Format(PART_INPUT, boundary, key));
                    // 送信用データ
                    body.DataStream = new MemoryStream(
                        _enc.GetBytes((string)param[key]));
                    // 送信用改行部
                    body.LineChange = _enc.GetBytes(CRLF);

                    bodyArray.Add(body);

                    length += body.HeaderBytes.Length;
                    length += body.LineChange.Length;
                    // DataStream.Length is the UTF-8 byte count of the value rather than its
                    // character count, so non-ASCII values are measured correctly.
                    length += body.DataStream.Length;
                }
                // A null contents array throws here and is wrapped as 537067521; an empty array
                // produces a body with form fields only.
                for (int i = 0; i < contents.Length; i++)
                {
                    // Path becomes the filename attribute in the part header, and Type becomes
                    // that part's Content-Type.
                    S1CLOAMultiPartData body = new S1CLOAMultiPartData();
                    // 送信用ヘッダ部
                    body.HeaderBytes = _enc.GetBytes(
                        string.Format(PART_FILE,
                            boundary, contents[i].Name,
                            contents[i].Path, contents[i].Type));
                    // 送信用データ
                    body.DataStream = new MemoryStream(contents[i].Data);
                    // 送信用改行部
                    body.LineChange = _enc.GetBytes(CRLF);
                    
                    bodyArray.Add(body);

                    length += body.HeaderBytes.Length;
                    length += body.LineChange.Length;
                    // The file data's length is the same as the new MemoryStream's length, so
                    // adding either one gives the same total.
                    length += contents[i].Data.Length;
                }

                bodyList = (S1CLOAMultiPartData[])bodyArray.ToArray(typeof(S1CLOAMultiPartData));

                // POSTデータの終わりにバウンダリを設定
                Byte[] endData = _enc.GetBytes(string.Format(PART_END, boundary));
                
                // The closing "--boundary--\r\n" marker is counted once, after all the parts.
                length += endData.Length;
                
                HttpWebRequest.DefaultCachePolicy
                    = new System.Net.Cache.HttpRequestCachePolicy(System.Net.Cache.HttpRequestCacheLevel.Default);
                
                S1CLOAWebSecProtocol.setTlsProtocol();

                webreq = (HttpWebRequest)HttpWebRequest.Create(servletUrl_);

                S1CLCMLog.trace(className_, Method, 0, "ServletURL : " + servletUrl_);
                S1CLCMLog.trace(className_, Method, 0, "SessionID  : " + (sessionId_ != null ? "***" : null));

                if (proxy_ != null)
                {
                    webreq.Proxy = proxy_;
                    OutputProxyInfo(proxy_);
                }
                webreq.Method = METHOD;
                webreq.ContentType = string.Format(CONTENT_TYPE_MULTIPART, boundary);
                
                /* HTTPのバージョンの指定 */
                webreq.ProtocolVersion = HttpVersion.Version11;
                S1CLCMLog.trace(className_, Method, 0, "ProtocolVersion:" + webreq.ProtocolVersion.ToString());

                /* HTTP KEEP-ALIVEを有効にする */
                webreq.KeepAlive = true;  
                S1CLCMLog.trace(className_, Method, 0, "KeepAlive:" + webreq.KeepAlive.ToString());

                webreq.Timeout = timeOut_;

                /* Http Content-Length Info */
                webreq.ContentLength = length;

                // ContentLength was fixed above from the computed total, so the bytes written
                // below must add up to exactly length; any change to the part layout needs the
                // same change in the length sums.
                if (sessionId_ != null)
                {
                    webreq.Headers.Set(COOKIE, SESSIONID + "=" + sessionId_);
                }
            
			    if (cookieCollection_ != null)
			    {
                    webreq.CookieContainer = new CookieContainer();
                    webreq.CookieContainer.Add(cookieCollection_);

			        /* 送信Cookieの取得確認 */
                    if (servletUrl_ != null)
                    {
                        Uri d_uri = new Uri(servletUrl_);
				        CookieCollection webreqCookies = webreq.CookieContainer.GetCookies(d_uri);
				        S1CLCMLog.trace(className_, Method, 0, "webreqCookies : " + webreqCookies.Count.ToString());
                    }
			    }
			    else
			    {
				    S1CLCMLog.trace(className_, Method, 0, "webreqCookies : null");
			    }

                /* リクエストの作成 */
                reqStream = webreq.GetRequestStream();
                
                // Each part is written as header, data and CRLF, and the end marker follows all
                // parts, which is the same order the length was summed in.
                for (int i = 0; i < bodyList.Length; i++)
                {
                    reqStream.Write(bodyList[i].HeaderBytes,
                        0, bodyList[i].HeaderBytes.Length);

                    // The buffer matches the whole stream length, so a part is normally copied in
                    // one Read and the loop covers short reads; a zero-length value yields an
                    // empty buffer and the loop ends at once.
                    byte[] buff = new byte[bodyList[i].DataStream.Length];
                    int size;
                    while ((size = bodyList[i].DataStream.Read(buff, 0, buff.Length)) != 0)
                    {
                        reqStream.Write(buff, 0, size);
                    }
                    
                    // Each part's stream is closed right after it is copied, so the bodyList
                    // entries handed back hold closed streams.
                    bodyList[i].DataStream.Close();
                    
                    reqStream.Write(bodyList[i].LineChange,
                        0, bodyList[i].LineChange.Length);
                }

                reqStream.Write(endData, 0, endData.Length);
                
                req = webreq;
            }
            catch (S1CLOAException ex)
            {
                S1CLCMLog.error(className_, Method, 1, 
                    ex.Code, ex.ToString());
                throw;
            }
            catch (Exception ex)
            {
                // Unlike the urlencoded variant, this variant gives a proxy 407 no separate code,
                // so every failure here becomes 537067521.
                if (ex is WebException)
                {
                    OutputWebException((WebException)ex);
                }

                Exception inner = ex.InnerException;
                if (inner is System.Net.Sockets.SocketException)
                {
                    OutputSocketException((System.Net.Sockets.SocketException)inner);
                }

                S1CLCMLog.error(className_, Method, 2, 
                    537067521L, ex.ToString());
                throw new S1CLOAException(537067521L, 
                    S1CLOAErrorManager.GetMessage(537067521L), ex);
            }
            finally
            {
                if (reqStream != null)
                {
                    reqStream.Close();
                }
            }
            
            S1CLCMLog.trace(className_, Method, 0, "EIXT");
        }

        /// <summary>オブジェクト情報のレスポンス出力処理。</summary>
        /// <param name="proxy">プロキシーオブジェクト。</param>
        private void OutputProxyInfo(WebProxy proxy)
        {
            string Method = "OutputProxyInfo";
            S1CLCMLog.trace(className_, Method, 0, "ENTER");

            // The logging helpers catch their own exceptions, so a failure while logging never
            // replaces the error that is being reported.
            try
            {
                // Only the proxy address and bypass entries are traced; no credential details are
                // logged.
                if (proxy_ != null)
                {
                    S1CLCMLog.trace(className_, Method, 0,
                        "Proxy.Address : " + (proxy_.Address != null ? proxy_.Address.ToString() : null));

                    String[] paramByPassList = proxy_.BypassList;

                    if (paramByPassList != null)
                    {
                        int length = paramByPassList.Length;
                        for (int i = 0; i < length; i++)
                        {
                            S1CLCMLog.trace(className_, Method, 0, "Proxy.BypassList[" + i.ToString() + "] : " + paramByPassList[i]);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                S1CLCMLog.error(className_, Method, 0, 0, ex.Message);
                S1CLCMLog.error(className_, Method, 0, 0, ex.StackTrace);
            }
            finally
            {
                S1CLCMLog.trace(className_, Method, 0, "EXIT");
            }
        }

        /// <summary>WebException情報のレスポンス出力処理。</summary>
        /// <param name="ex">WebExceptionのオブジェクト。</param>
        private void OutputWebException(WebException ex)
        {
            String Method = "OutputWebException";
            S1CLCMLog.trace(className_, Method, 0, "ENTER");

            try
            {
                S1CLCMLog.trace(className_, Method, 0,
                    "==========WebException Detail Information - start==========");
                S1CLCMLog.trace(className_, Method, 0,
                    "WebException.Message => " + ex.Message);
                S1CLCMLog.trace(className_, Method, 0,
                    "WebException.Status => " + ex.Status.ToString());
                WebResponse response = null;
                try
                {
                    // ex.Response is closed in the finally below once its details are logged, so
                    // callers must read what they need from it before calling this method.
                    response = ex.Response;
                    if (response != null && response is HttpWebResponse)
                    {
                        HttpWebResponse httpResponse = (HttpWebResponse)response;
                        S1CLCMLog.trace(className_, Method, 0,
                            "HttpWebResponse.Method => " + httpResponse.Method);
                        S1CLCMLog.trace(className_, Method, 0,
                            "HttpWebResponse.ProtocolVersion => " +
                            (httpResponse.ProtocolVersion != null ?
                                httpResponse.ProtocolVersion.ToString() : null));
                        S1CLCMLog.trace(className_, Method, 0,
                            "HttpWebResponse.Server => " +
                            httpResponse.Server);
                        S1CLCMLog.trace(className_, Method, 0,
                            "HttpWebResponse.ResponseUri => " +
                            (httpResponse.ResponseUri != null ?
                                httpResponse.ResponseUri.ToString() : null));
                        S1CLCMLog.trace(className_, Method, 0,
                            "HttpWebResponse.StatusCode => " +
                            httpResponse.StatusCode.ToString());
                        S1CLCMLog.trace(className_, Method, 0,
                            "HttpWebResponse.StatusDescription => " +
                            httpResponse.StatusDescription);
                        // Each header is logged with its combined value string, one line per
                        // header name.
                        String[] keys = httpResponse.Headers.AllKeys;
                        for (int i = 0; i < keys.Length; i++)
                        {
                            String value = httpResponse.Headers[keys[i]];
                            S1CLCMLog.trace(className_, Method, 0,
                                "HttpWebResponse.Headers => " + keys[i] + ": " + value);
                        }
                    }
                }
                finally
                {
                    if (response != null)
                    {
                        response.Close();
                    }
                }
                S1CLCMLog.trace(className_, Method, 0,
                    "WebException.StackTrace => ");
                S1CLCMLog.trace(className_, Method, 0,
                    ex.StackTrace);
                S1CLCMLog.trace(className_, Method, 0,
                    "WebException.ToString => ");
                S1CLCMLog.trace(className_, Method, 0,
                    ex.ToString());
                S1CLCMLog.trace(className_, Method, 0,
                    "==========WebException Detail Information - end==========");
            }
            catch (Exception ex2)
            {
                S1CLCMLog.error(className_, Method, 0, 0, ex2.Message);
                S1CLCMLog.error(className_, Method, 0, 0, ex2.StackTrace);
            }
            finally
            {
                S1CLCMLog.trace(className_, Method, 0, "EXIT");
            }
        }

        /// <summary>SocketException情報のレスポンス出力処理。</summary>
        /// <param name="ex">SocketExceptionのオブジェクト。</param>
        private void OutputSocketException(System.Net.Sockets.SocketException ex)
        {
            String Method = "OutputSocketException";
            S1CLCMLog.trace(className_, Method, 0, "ENTER");

            try
            {
                // Message, ErrorCode, NativeErrorCode and SocketErrorCode are all logged, followed
                // by the stack trace, so the socket failure can be identified from the trace
                // alone.
                S1CLCMLog.trace(className_, Method, 0,
                    "==========SocketException Detail Information - start==========");
                S1CLCMLog.trace(className_, Method, 0,
                    "SocketException.Message => " + ex.Message);
                S1CLCMLog.trace(className_, Method, 0,
                    "SocketException.ErrorCode => " + ex.ErrorCode.ToString());
                S1CLCMLog.trace(className_, Method, 0,
                    "SocketException.NativeErrorCode => " + ex.NativeErrorCode.ToString());
                S1CLCMLog.trace(className_, Method, 0,
                    "SocketException.SocketErrorCode => " + ex.SocketErrorCode.ToString());
                S1CLCMLog.trace(className_, Method, 0,
                    "SocketException.StackTrace => ");
                S1CLCMLog.trace(className_, Method, 0,
                    ex.StackTrace);
                S1CLCMLog.trace(className_, Method, 0,
                    "SocketException.ToString => ");
                S1CLCMLog.trace(className_, Method, 0,
                    ex.ToString());
                S1CLCMLog.trace(className_, Method, 0,
                    "==========SocketException Detail Information - end==========");
            }
            catch (Exception ex2)
            {
                S1CLCMLog.error(className_, Method, 0, 0, ex2.Message);
                S1CLCMLog.error(className_, Method, 0, 0, ex2.StackTrace);
            }
            finally
            {
                S1CLCMLog.trace(className_, Method, 0, "EXIT");
            }
        }
    }
} //end of namespace
