/*
 * Requests procedure information from the servlet by posting the organization code, procedure
 * identifier, versions and link kind through the inherited getRequestData and post, and returns
 * the parsed XML reply. The arrival number is added only when the link kind is "05" or "01" and
 * the number is non-empty; every other field is always sent. An S1CLOAException already raised by
 * the base passes through with its code, and anything else becomes 537329665.
 */
using System;
using System.Collections;
using System.Net;

namespace com.pelvitia.mc.s1.cl
{
	/// <summary>执行程序识别编号信息请求的类。</summary>
    public class S1CLOAProcInfoReq:S1CLOAReqBase
	{
        /// <summary>程序名称的键。</summary>
        public static string KEY_STYLE_NAME = "様式名称";
        /// <summary>程序识别编号的键。</summary>
        public static string KEY_STYLE_ID = "様式識別子";
        /// <summary>程序修订版的键。</summary>
        public static string KEY_STYLE_VERSION = "様式バージョン";

        /// <summary>
        /// クラス名(クラスのTYPE_NAMEをセットする)
        /// トレース出力用に使用する変数
        /// </summary>
        private string className_ = null;
		
		/// <summary>构造函数。</summary>
        public S1CLOAProcInfoReq()
        {
            className_ = this.GetType().Name;
        }

	    /// <summary>执行程序识别编号信息请求。</summary>
	    /// <param name="partyCode">当事者代码（组织代码）。</param>
        /// <param name="procID">程序识别编号。</param>
        /// <param name="procVL">程序修订版。</param>
        /// <param name="officeStyleVL">文书程序版本。</param>
        /// <param name="clientVL">客户端程序版本。</param>
        /// <param name="cooperationKind">链接类型。</param>
        /// <param name="arriveNum">到达号。</param>
        /// <returns>来自服务器的响应数据。</returns>
		public S1CLOAResponseData request(string partyCode, string procID, 
			string procVL, string officeStyleVL, string clientVL, 
            string cooperationKind, string arriveNum)
		{
			string Method = "request";
			S1CLCMLog.trace(className_, Method, 0, "ENTER");

            S1CLOAResponseData resData = null;

            try
            {
                Hashtable param = new Hashtable();
                HttpWebRequest request = null;

                // Every value added must be non-null, because getRequestData escapes each one with
                // Uri.EscapeDataString.
                param.Add("dantaiCode", partyCode);
                param.Add("tetsuzukiShikibetsushi", procID);
                param.Add("tetsuzukiVersion", procVL);
                param.Add("officeYoushikiVersion", officeStyleVL);
                param.Add("clientAppVersion", clientVL);
                // cooperationKind must not be null, because the Equals calls below would throw
                // NullReferenceException, which the generic catch wraps as 537329665.
                param.Add("renkeiShubetsu", cooperationKind);
                // 链接类型为"05"或"01"且到达号不是空的情况
                if (cooperationKind.Equals("05") || cooperationKind.Equals("01"))
                {
                    // Example: kind "05" with arriveNum "" leaves the field out, kind "01" with
                    // "123" sends toutatsuBangou=123, and kind "02" never sends it whatever
                    // arriveNum holds.
                    if (arriveNum != null && arriveNum.Length != 0)
                    {
                        // リクエストに到達番号を追加する。 
                        param.Add("toutatsuBangou", arriveNum);
                    }            
                }
                // This action verb is the only field that sets this request apart from the login
                // request, which shares the same base plumbing.
                param.Add("uji.verb", "doMSShinseiCheck");

                /* リクエストを作成 */
                getRequestData(param, out request);

                // post reuses any session ID and cookies already held by this object, so they must
                // be set before getRequestData if the request belongs to an existing session.
                resData = post(request);
            }
            catch (S1CLOAException ex)
            {
                S1CLCMLog.error(className_, Method, 1, 
                    ex.Code, ex.ToString());
                throw;
            }
            catch (Exception ex)
            {
                S1CLCMLog.error(className_, Method, 2, 
                    537329665L, ex.ToString());
                throw new S1CLOAException(537329665L, 
                    S1CLOAErrorManager.GetMessage(
                    537329665L), ex);
            }

			S1CLCMLog.trace(className_, Method, 0, "EIXT");
            return resData;
		}

    }
}
