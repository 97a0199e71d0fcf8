/*
 * Downloads an encrypted document over HTTP and returns the ContentData of the object that
 * ESigAssist.VerifyPKCS7 builds from it. GetPKCS7File posts a form body to the given URL, sends
 * the session ID as a JSESSIONID cookie and reads the whole response into a byte array. On a
 * network failure it shows a message box unless silent mode is on, then throws S1CLODException.
 * DecryptionPKCS7 takes those bytes and maps each library failure to its own message code. The
 * only state is the optional proxy, which has to be set through Proxy before GetPKCS7File for the
 * request to use it.
 */
using System;
using System.IO;
using System.Net;
using System.Reflection;
using System.Windows.Forms;
using PelvitiaFFST.ESig;

namespace com.pelvitia.mc.s1.cl
{
    class S1CLODPKCS7
    {
		/// <summary>
		/// この程度のサイズはPKCS#7が保存された手続書類（入力フォームの場合は数百KBないし数MB、ファイル添付申請の場合は数MB 程度）をダウンロードすれば
		/// 足りることが多いだろう。これよりサイズが大きい場合、配列再確保が起こり性能が幾分低下するかもしれないが、単に遅いだけなので問題はない。
		/// </summary>
		private const int BUFFER_EXTEND = 8192;

		/// <summary>
		/// Stays null until Proxy is set; while it is null the request keeps the default proxy that
		/// WebRequest.Create assigns.
		/// </summary>
		private System.Net.WebProxy proxy_ = null;


		/**
		 * 暗号化ファイル取得要求を発行し、応答から暗号化ファイルを取得する<br>
		 * 
		 * @param 		url				暗号化ファイルのダウンロード要求送信先
		 * @param 		sessionId		ダウンロード要求送信に使用するセッションID
		 * @param 		postParam		ダウンロード要求送信に使用するアプリケーションパラメータ
		 * @return		pkcs7EncData	暗号化ファイル取得要求の応答データ
		 * @exception   S1CLODException PKCS#7署名を取得できない
		 * @throws		S1CLODException PKCS#7署名を取得できない
		 * @see
		 * @since		2010.09 初版
		 */
		public byte[] GetPKCS7File(String url, String sessionId, String postParam)
        {

            String className = MethodBase.GetCurrentMethod().DeclaringType.Name;
            String methodName = MethodBase.GetCurrentMethod().Name;

            // The session ID is masked using itself as the search text, so a non-empty ID is
            // logged as eight asterisks. The url and postParam are logged as given.
            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START,
                "ENTER"
                + "\r\nurl=" + url
                + "\r\nsessionId=" + maskSessionId(sessionId, sessionId)
                + "\r\npostParam=" + postParam);

            Byte[] postDataBytes = null;
            Byte[] pkcs7EncData = null;
            // The fixed verb parameter always comes first. postParam is appended after '&' without
            // encoding, so it must already be form-encoded; for example "a=1" gives
            // "uji.verb=doMSShinseiEncFileDL&a=1".
            String postDataString = "uji.verb=doMSShinseiEncFileDL";

            if (postParam != null)
            {
                postDataString += "&" + postParam;
            }
            // Encoding.ASCII replaces each non-ASCII character with '?', so the posted bytes match
            // the text only when the text is ASCII.
            postDataBytes = System.Text.Encoding.ASCII.GetBytes(postDataString);

            HttpWebRequest httpWebRequest = null;
            Stream requestStream = null;
            HttpWebResponse httpWebResponse = null;
            Stream responseStream = null;

            try
            {
				// TLSバージョンをチェック
				S1CLOAWebSecProtocol.setTlsProtocol();
				// 取得要求用オブジェクトを生成する
				httpWebRequest = (HttpWebRequest)WebRequest.Create(url);
				if (proxy_ != null)
				{
					httpWebRequest.Proxy = proxy_;
				}
                // 送信に使うメソッド、データのタイプを指定する
                httpWebRequest.Method = "POST";
                httpWebRequest.ContentType = "application/x-www-form-urlencoded";

                // リクエストデータのバイト数を取得しセットする
                httpWebRequest.ContentLength = postDataBytes.Length;
                // HTTP/1.0 with KeepAlive off means the connection is closed after this response
                // instead of being kept for reuse.
                httpWebRequest.ProtocolVersion = System.Net.HttpVersion.Version10;
                httpWebRequest.KeepAlive = false;

				// Cookieの設定
				httpWebRequest.Headers.Set("Cookie", "JSESSIONID=" + sessionId);

                // The headers, including the cookie just set, pass through maskSessionId so the
                // session value does not reach the log in clear.
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING,
                    "リクエスト"
                    + "\r\nHttpWebRequest {"
                    + "\r\nHeaders=\r\n" + maskSessionId(httpWebRequest.Headers.ToString(), sessionId)
                    + "\r\nContentLength=" + httpWebRequest.ContentLength.ToString()
                    + "\r\n}"
                    + "\r\npostDataBytes=" + System.Text.Encoding.ASCII.GetString(postDataBytes));

                //データを送信するためのStreamを取得する
                requestStream = httpWebRequest.GetRequestStream();
                //送信するデータを書き込む
                requestStream.Write(postDataBytes, 0, postDataBytes.Length);
                //閉じる
                requestStream.Close();
                // Nulling the closed stream leaves the finally block to close only a stream that
                // an exception left open.
                requestStream = null;
                //Responseを取得する
                httpWebResponse = (HttpWebResponse)httpWebRequest.GetResponse();

                // サーバから受け取ったヘッダを読む
                S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING,
                    "レスポンス"
                    + "\r\nHttpWebResponse {"
                    + "\r\nStatusCode=" + httpWebResponse.StatusCode.ToString()
                    + " (" + httpWebResponse.StatusDescription + ")"
                    + "\r\nHeaders=\r\n" + httpWebResponse.Headers.ToString()
                    + "\r\n}");

                responseStream = httpWebResponse.GetResponseStream();

                // ここから
                pkcs7EncData = new Byte[BUFFER_EXTEND];
                // Before each Read the buffer is nBytes + BUFFER_EXTEND long, so asking for
                // BUFFER_EXTEND bytes at offset nBytes always fits. For example, a first read of
                // 5000 bytes makes nBytes 5000 and grows the array to 13192, and the next read may
                // fill positions 5000 to 13191.
                int nBytes = 0;
                int length;

                while ((length = responseStream.Read(pkcs7EncData, nBytes, BUFFER_EXTEND)) > 0)
                {
                    nBytes += length;
                    Array.Resize(ref pkcs7EncData, nBytes + BUFFER_EXTEND);
                }

                // Trims the unused tail. An empty response body gives a zero-length array, not
                // null.
                Array.Resize(ref pkcs7EncData, nBytes);
                // ここまで
                responseStream.Close();
                responseStream = null;
            }
            catch (WebException ex)
            {
                // -------------------------------------
                // 通信エラー
                // [S1CLM3002E] HTTPサーバへのアクセスに失敗しました
                // -------------------------------------
                String message = "コード：S1CLM3002E\r\n" + System.Text.RegularExpressions.Regex.Unescape(Properties.Settings.Default.S1CLM3002E);
                // Only WebException is handled here; any other exception, such as a
                // UriFormatException from a malformed url, leaves the method as it is.
                // Regex.Unescape turns escape sequences stored in the setting, such as \r\n, into
                // real characters for the dialog.
                if (!S1CLODProgram.param.IsSilentMode)
                    MessageBox.Show(message, Properties.Settings.Default.MsgCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);
                // The log receives both the setting text and the WebException message. The thrown
                // S1CLODException carries only the code and the setting text.
                S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_00,
                    "S1CLM3002E", Properties.Settings.Default["S1CLM3002E"].ToString());
                S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_00,
                    "S1CLM3002E", ex.Message);
                throw new S1CLODException("S1CLM3002E", Properties.Settings.Default["S1CLM3002E"].ToString());
            }
            finally
            {
                if (responseStream != null) responseStream.Close();
                if (requestStream != null) requestStream.Close();
            }

            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.END, "EXIT");

            return pkcs7EncData;
		}

        /// <summary>
        /// ログ出力用にセッションIDを伏せ字にする
        /// </summary>
        private static String maskSessionId(String text, String sessionId)
        {
            // Returns text unchanged when either argument is null or empty. Otherwise every
            // occurrence of sessionId becomes eight asterisks; for example ("JSESSIONID=abc",
            // "abc") gives "JSESSIONID=********".
            if (String.IsNullOrEmpty(text) || String.IsNullOrEmpty(sessionId)) return text;
            return text.Replace(sessionId, "********");
        }

        /// <summary>
        /// 復号処理を行う
        /// </summary>
        /// <param name="pkcs7EncData">PKCS7形式で暗号化されたﾃﾞｰﾀ</param>
        /// <returns>pkcs7DecData PKCS7形式ﾃﾞｰﾀ</returns>
        /// <exception cref="S1CLODException">復号化が失敗したとき</exception>
        public byte[] DecryptionPKCS7(ref Byte[] pkcs7EncData)
        {
            String className = MethodBase.GetCurrentMethod().DeclaringType.Name;
            String methodName = MethodBase.GetCurrentMethod().Name;

            // pkcs7EncData is dereferenced here, before the try. A null array therefore throws
            // NullReferenceException, and no handler below converts it.
            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.START,
                "ENTER"
                + "\r\npkcs7EncData.Length="
                + pkcs7EncData.Length.ToString());

            Byte[] pkcs7DecData = null;
            try
            {
                // The array is passed by ref but is not replaced here. If VerifyPKCS7 returns
                // null, the method returns null without raising an error.
                ESigPKCS7Info esInfo = new ESigAssist().VerifyPKCS7(pkcs7EncData);

                if (esInfo != null)
                    pkcs7DecData = esInfo.ContentData;
            }
            catch (ESigVerifyException ex)
            {
                // Handlers are tried in order. ESigVerifyException becomes S1CLM3005E, any other
                // ESigException becomes S1CLM3004E, and everything else becomes S1CLM3992E. Each
                // handler logs its message text and the full exception before throwing.
                String traceStr = (String)Properties.Settings.Default["S1CLM3005E"];
                S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_00,
                    "S1CLM3005E", traceStr);
                S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_00,
                    "S1CLM3005E", ex.ToString());
                throw new S1CLODException("S1CLM3005E",
                    Properties.Settings.Default["S1CLM3005E"].ToString());
            }
            catch (ESigException ex)
            {
                String traceStr = (String)Properties.Settings.Default["S1CLM3004E"];
                S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_01,
                    "S1CLM3004E", traceStr);
                S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_01,
                    "S1CLM3004E", ex.ToString());
                throw new S1CLODException("S1CLM3004E",
                    Properties.Settings.Default["S1CLM3004E"].ToString());


            }
            catch (Exception ex)
            {
                String traceStr = (String)Properties.Settings.Default["S1CLM3992E"];
                S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_02,
                    "S1CLM3992E", traceStr);
                S1CLCMLog.error(className, methodName, (int)Consts.METHOD_SEQ.PROCESSING_02,
                    "S1CLM3992E", ex.ToString());
                throw new S1CLODException("S1CLM3992E",
                    Properties.Settings.Default["S1CLM3992E"].ToString());
            }

            S1CLCMLog.trace(className, methodName, (int)Consts.METHOD_SEQ.END, "EXIT");
            return pkcs7DecData;
        }

		/// <summary>
		/// プロキシを使用して通信するときの設定。
		/// </summary>
		/// <value>プロキシ情報（URIとかID・パスとか）</value>
		public WebProxy Proxy
		{
			// Write-only. The value is read when GetPKCS7File builds its request, so setting it
			// later affects only later downloads.
			set { proxy_ = value; }
		}
	}
}
