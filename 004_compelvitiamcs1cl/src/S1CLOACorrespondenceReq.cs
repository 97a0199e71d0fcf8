/*
 * Sends a 通信欄 entry to the server with the verb doMSShinseiTsuushinran and returns the response.
 * The parameter table holds the text and the verb. The inherited getRequestData turns the table
 * into an HttpWebRequest, and the inherited post sends it and produces the response.
 */
using System;
using System.Collections;
using System.Net;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// 通信欄入力要求の送信を行う。
    /// </summary>
    public class S1CLOACorrespondenceReq : S1CLOAReqBase
    {
        /// <summary>
        /// クラス名称
        /// </summary>
        private string className_;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public S1CLOACorrespondenceReq()
        {
            className_ = this.GetType().Name;
        }

        /// <summary>
        /// [通信欄入力要求]メソッド
        /// </summary>
        /// <param name="correspondenceColmn">通信欄</param>
        /// <returns>レスポンスデータ</returns>
        /// <remarks>
        /// 通信欄入力を行う情報をＨＴＴＰリクエストで送信する。リクエスト送信後、
        /// レスポンスを受信する。
        /// </remarks>
        public S1CLOAResponseData request(string correspondenceColmn)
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

                // A null correspondenceColmn is accepted by Hashtable and handed on as is; no
                // length or content check is done here.
                parameterHash.Add(
                    S1CLOAConst.CORRESPONDENCECOLMN,
                    correspondenceColmn);
                parameterHash.Add(
                    S1CLOAConst.VERB,
                    "doMSShinseiTsuushinran");

                //リクエスト作成
                getRequestData(
                    parameterHash,
                    out request);

                //ポストリクエスト送信・レスポンス受信
                rsp = post(
                    request);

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
