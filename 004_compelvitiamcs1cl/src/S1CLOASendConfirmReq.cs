/*
 * Sends a request with the verb doMSShinseiKakunin and returns the parsed response. request puts
 * the uji.verb entry into a Hashtable and passes it to the inherited getRequestData, which hands
 * back an HttpWebRequest through its out parameter. That request is then given to the inherited
 * post, and post's S1CLOAResponseData is returned to the caller unchanged.
 */
using com.pelvitia.mc.s1.cl;
using System;
using System.Collections;

namespace com.pelvitia.mc.s1.cl
{
	/// <summary>
    /// 電子申請.jp送信呼び出しリクエストクラス
	/// </summary>
    public class S1CLOASendConfirmReq : S1CLOAReqBase
	{
        /// <summary>
        /// クラス名
        /// </summary>
        private String className_;

        /// <summary>
        ///  コンストラクタ
        /// </summary>
        public S1CLOASendConfirmReq()
		{
            className_ = this.GetType().Name;

        }

        /// <summary>
        /// リクエストの発行
        /// </summary>
        public S1CLOAResponseData request()
        {
            String logMethodName = "request";
            S1CLCMLog.trace(className_, logMethodName, 0, "ENTER");

            // Stays null only if an exception is thrown, and in that case the method does not
            // return at all.
            S1CLOAResponseData response = null;
            try
            {
                Hashtable reqDataHashtable = new Hashtable();
                System.Net.HttpWebRequest webReq = null;

                // リクエスト種別の登録
                reqDataHashtable.Add("uji.verb", "doMSShinseiKakunin");

                // リクエストデータの取得
                getRequestData(reqDataHashtable, out webReq);

                // リクエストの発行
                response = post(webReq);

            }
            catch (S1CLOAException exc)
            {
                // An error already raised as S1CLOAException, for example from post, is logged
                // with its own code and passed through unchanged.
                S1CLCMLog.error(className_, logMethodName, 1, exc.Code, exc.ToString());
                throw;
            }
            catch (System.Exception exc)
            {
                // Any other failure is wrapped as 537329665, so callers catch a single exception
                // type.
                S1CLCMLog.error(className_, logMethodName, 2, 537329665L, exc.ToString());
                throw new S1CLOAException(537329665L, S1CLOAErrorManager.GetMessage(
                        537329665L), exc);
            }
            S1CLCMLog.trace(className_, logMethodName, 0, "EIXT");
            return response;
        }
	}
}
