/*
 * Sends a 通信欄 entry together with mail settings to the server and returns the response. It uses
 * the same verb, doMSShinseiTsuushinran, as S1CLOACorrespondenceReq, and differs only by adding
 * the mail flag, title and body to the parameter table. The inherited getRequestData then builds
 * the request, and the inherited post sends it.
 */
using System;
using System.Collections;
using System.Net;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// 通信欄入力要求(メール送信有り)の送信を行う。
    /// </summary>
    public class S1CLOACorrespondenceMailReq : S1CLOAReqBase
    {
        /// <summary>
        /// クラス名称
        /// </summary>
        private string className_;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public S1CLOACorrespondenceMailReq()
        {
            className_ = this.GetType().Name;
        }

        /// <summary>
        /// [通信欄入力要求(メール送信有り)]メソッド
        /// </summary>
        /// <param name="correspondenceColmn">通信欄</param>
        /// <param name="mailSend">メール送信フラグ</param>
        /// <param name="mailTitle">メールタイトル</param>
        /// <param name="mailText">メール本文</param>
        /// <returns>レスポンスデータ</returns>
        /// <remarks>
        /// 通信欄入力を行う情報をＨＴＴＰリクエストで送信する。リクエスト送信後、
        /// レスポンスを受信する。
        /// </remarks>
        public S1CLOAResponseData request(
            string correspondenceColmn, 
            int mailSend, 
            string mailTitle, 
            string mailText)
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

                // Each key is a distinct S1CLOAConst name, so Hashtable.Add meets no duplicate.
                // Null text values are accepted by Hashtable and passed on as they are.
                parameterHash.Add(
                    S1CLOAConst.CORRESPONDENCECOLMN,
                    correspondenceColmn);
                // The flag is sent as its decimal text, so 1 becomes "1"; the value is not checked
                // against any range here.
                parameterHash.Add(
                    S1CLOAConst.MAILSEND,
                    mailSend.ToString());
                parameterHash.Add(
                    S1CLOAConst.MAILTITLE,
                    mailTitle);
                parameterHash.Add(
                    S1CLOAConst.MAILTEXT,
                    mailText);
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
                // Failures other than S1CLOAException are logged with step 2 and wrapped as
                // 537329665, keeping the original as the inner exception.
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
