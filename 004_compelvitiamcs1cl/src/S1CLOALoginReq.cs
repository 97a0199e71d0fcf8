/*
 * Sends the login request through the inherited S1CLOAReqBase plumbing, using either a user ID and
 * password or an inquiry number, each with a forced-login flag. Both overloads fill the same five
 * form fields, sending the unused credential fields as empty strings. getRequestData then builds
 * and writes the POST body, and post sends it and parses the XML reply. The base keeps the session
 * ID and cookies from the reply, and its public SessionID and CookieCollection properties expose
 * them afterwards.
 */
using System;
using System.Net;
using System.Collections;

namespace com.pelvitia.mc.s1.cl
{
	/// <summary>执行登录请求的类。</summary>
	public class S1CLOALoginReq:S1CLOAReqBase
    {
	    /// <summary>详细错误代码的键。</summary>
	    public static string KEY_DETAIL_CODE = "詳細コード";
        /// <summary>处理类的名称（用于日志）。</summary>
        private string className_ = null;

        /// <summary>构造函数。</summary>
        public S1CLOALoginReq()
        {
            className_ = this.GetType().Name;
        }

        /// <summary>执行登录请求。</summary>
        /// <param name="userID">用户帐户（个人编号）。</param>
        /// <param name="password">用户密码。</param>
        /// <param name="forcedLogin">认证同时连接排他设置。0:停止 1:强制开始</param>
        /// <returns>来自服务器的响应数据。</returns>
        public S1CLOAResponseData request(string userID, string password, 
            string forcedLogin)
        {
            string Method = "request";
            // Only the forced-login flag is traced; the user ID and password are kept out of the
            // log.
            S1CLCMLog.trace(className_, Method, 0, string.Format(
                "ENTER forcedLogin={0}", forcedLogin));
            
            S1CLOAResponseData resData = null;

            try
            {
                // Hashtable enumerates in hash order, so the encoded body lists these fields in
                // that order rather than the order they are added.
                Hashtable param = new Hashtable();
                HttpWebRequest request = null;

                // Values must be non-null, because getRequestData escapes each one with
                // Uri.EscapeDataString; a null argument fails there and arrives here already
                // wrapped as 537067521.
                param.Add("userId", userID);
                param.Add("password", password);
                // The inquiry-number field is still sent, empty, so this form carries the same
                // field set as the inquiry-number overload.
                param.Add("toiawaseBangou", "");
                param.Add("kyouseiLoginFlag", forcedLogin);
                // Both overloads send the same uji.verb action and differ only in which credential
                // fields are filled.
                param.Add("uji.verb", "doMSShinseiAuth");
                                
                // getRequestData creates the request and writes and closes its body, and post then
                // only reads the reply, so the two calls must stay in this order.
                getRequestData(param, out request);                   
                resData = post(request);
            }
            catch (S1CLOAException ex)
            {
                // Errors already wrapped by getRequestData or post keep their network codes; only
                // other failures become 537329665.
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

        /// <summary>执行登录请求。</summary>
        /// <param name="InquiryNum">问询号。</param>
        /// <param name="forcedLogin">认证同时连接排他设置。0:停止 1:强制开始</param>
        /// <returns>来自服务器的响应数据。</returns>
        public S1CLOAResponseData request(string InquiryNum, 
            string forcedLogin)
        {
            string Method = "request";
            S1CLCMLog.trace(className_, Method, 0, string.Format(
                "ENTER forcedLogin={0}", forcedLogin));
            
            S1CLOAResponseData resData = null;

            try
            {
                Hashtable param = new Hashtable();
                HttpWebRequest request = null;

                // User ID and password go out as empty strings so the form keeps all five fields,
                // with the inquiry number as the only credential.
                param.Add("userId", "");
                param.Add("password", "");
                param.Add("toiawaseBangou", InquiryNum);
                param.Add("kyouseiLoginFlag", forcedLogin);
                param.Add("uji.verb", "doMSShinseiAuth");

                getRequestData(param, out request);                   
                // The session ID and cookies captured by post remain on this object after a
                // successful login.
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
} //end of namespace
