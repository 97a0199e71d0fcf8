/*
 * Sends the end request, with the verb doMSShinseiShuuryou, to the server and returns the
 * response. The parameter table carries only the verb. The inherited getRequestData builds the
 * HttpWebRequest from it, and the inherited post sends it and yields the response data.
 */
using System;
using System.Net;
using System.Collections;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// 終了要求の送信を行う。
    /// </summary>
    public class S1CLOAEndReq : S1CLOAReqBase
    {
        /// <summary>
        /// クラス名称
        /// </summary>
        private string className_;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public S1CLOAEndReq()
        {
            className_ = this.GetType().Name;
        }

        /// <summary>
        /// [終了要求]メソッド
        /// </summary>
        /// <returns>レスポンスデータ</returns>
        /// <remarks>
        /// 終了を行う情報をＨＴＴＰリクエストで送信する。リクエスト送信後、
        /// レスポンスを受信する。
        /// </remarks>
        public S1CLOAResponseData request()
        {
            string methodName = "request";

            S1CLCMLog.trace(className_,
                methodName,
                0,
                "ENTER");

            S1CLOAResponseData rsp = null;

            try
            {
                //HTTPパラメータ設定
                Hashtable parameterHash = new Hashtable();
                HttpWebRequest request = null;

                // The verb is the only entry this method adds, so the request differs from the
                // other verb-only requests only by this value.
                parameterHash.Add(
                    S1CLOAConst.VERB,
                    "doMSShinseiShuuryou");

                //リクエスト作成
                getRequestData(
                    parameterHash,
                    out request);

                //ポストリクエスト送信・レスポンス受信
                rsp = post(request);

            }
            catch (S1CLOAException ex)
            {
                // An S1CLOAException from building or posting keeps its code: it is logged with
                // step 1 and rethrown.
                S1CLCMLog.error(className_,
                methodName,
                1,
                ex.Code, ex.ToString());
                throw;
            }
            catch (Exception ex)
            {
                // Other exceptions are logged with step 2 and wrapped with code 537329665, keeping
                // the original as the inner exception.
                S1CLCMLog.error(className_,
                    methodName,
                    2,
                    537329665L,
                    ex.ToString());

                //通信要求ＩＦ処理実行エラーが発生
                throw new S1CLOAException(
                    537329665L,
                    S1CLOAErrorManager.GetMessage(
                        537329665L),
                    ex);
            }

            S1CLCMLog.trace(className_,
                methodName,
                0,
                "EIXT");
            return rsp;
        }
    }
}
