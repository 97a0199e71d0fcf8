/*
 * Wraps one PelvitiaFFST electronic signature certificate and exposes its subject, issuer, expiry
 * and serial number as strings, all read once in the constructor. Subject and issuer pass through
 * convertDN, which moves any component written with the UID object identifier to the front under
 * the name UID. getSignatureAlgorithm reads the certificate's signature algorithm through
 * X509Certificate2 and maps its friendly name to the signature and digest enums of the ESig
 * library. Failures are raised as S1CLOAException: 537329665 for unexpected errors and 537001989
 * for an algorithm outside the six supported names.
 */
using System;
using System.Security.Cryptography.X509Certificates;

namespace com.pelvitia.mc.s1.cl
{
	/// <summary>
	/// 電子証明書
	/// </summary>
	public class S1CLOACert
	{
        /// <summary>
        /// 証明書
        /// </summary>
        private PelvitiaFFST.ESig.ESigCert cert_;

		/// <summary>
		/// Subject
		/// </summary>
		private string subject_;

        /// <summary>
        /// Issuer
        /// </summary>
        private string issuer_;

        /// <summary>
        /// 有効期間
        /// </summary>
        private string validDate_;

        /// <summary>
        /// 証明書シリアル番号
        /// </summary>
        private string serialNum_;

        /// <summary>			
        /// クラス名称
        /// </summary>	
        private string className_;


        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="cert">証明書</param>
        internal S1CLOACert(PelvitiaFFST.ESig.ESigCert cert)
        {
            // The constructor is internal, so instances are created inside this assembly, for
            // example by the S1CLOACertList indexer.
            className_ = this.GetType().Name;
            string methodName = "S1CLOACert";

            S1CLCMLog.trace(className_, methodName, 0, "ENTER");

            try
            {

                // If any of the conversions below throws, the object is discarded, so callers get
                // either all four strings set or an exception.
                cert_ = cert;
                // A null Subject or Issuer makes convertDN throw, and that is reported here as
                // 537329665.
                subject_ = convertDN(cert.Subject);
                issuer_ = convertDN(cert.Issuer);
                // Expiry and serial number are stored exactly as the ESig library formats them; no
                // parsing is done here.
                validDate_ = cert.GetExpirationDateString();
                serialNum_ = cert.GetSerialNumberString();
            }
            catch (Exception ex)
            {
                S1CLCMLog.error(className_, 
                        methodName, 
                        1,
                        537329665L,
                        ex.ToString());

                //端末処理実行時に予期しないエラー
                throw new S1CLOAException(
                    537329665L,
                    S1CLOAErrorManager.GetMessage(
                        537329665L), 
                        ex);
            }

            S1CLCMLog.trace(className_, methodName, 0, "EIXT");
        }

        /// <summary>
        /// X509Certプロパティ
        /// </summary>
        internal PelvitiaFFST.ESig.ESigCert Cert
        {
            get { return cert_; }
        }

        /// <summary>
        /// Subject属性値 
        /// </summary>
        public string Subject
        {
            // Returns the converted form, so any UID component appears first.
            get { return subject_; }
        }

        /// <summary>
        /// 発行者属性値
        /// </summary>
        public string Issuer
        {
            get { return issuer_; }
        }

        /// <summary>
        /// 証明書シリアル番号属性値
        /// </summary>
        public string SerialNumber
        {
            get { return serialNum_; }
        }

        /// <summary>
        /// 有効期間属性値
        /// </summary>
        public string ValidDate
        {
            get { return validDate_; }
        }

        /// <summary>
        /// DN文字列を変換する
        /// </summary>
        /// <param name="dnstr">DN文字列</param>
        private string convertDN(string dnstr)
        {
            // Rewrites a comma-separated DN so that each component starting with the UID object
            // identifier is renamed UID and moved to the front, while the other components keep
            // their order. Example: CN=A,OID.0.9.2342.19200300.100.1.1=u1,O=B becomes
            // UID=u1,CN=A,O=B.
            className_ = this.GetType().Name;
            string methodName = "convertDN";

            S1CLCMLog.trace(className_, 
                methodName, 
                0, 
                "ENTER");

            string strResult = null;
            // Splitting happens at every comma, with no regard to quoting or escaping, and empty
            // pieces between adjacent commas are dropped.
            char[] splitChar = new char[]{','};

            try
            {
                //変換後の文字列
                string convertedStr = "";
                //カンマ区切りで文字列を分割 
                string[] split = dnstr.Split(splitChar, StringSplitOptions.RemoveEmptyEntries);
                for(int i = 0 ; i < split.Length ; i++)
                {
                    //UIDであればUIDに変換して分割した最初に追加
                    if (split[i].StartsWith("OID.0.9.2342.19200300.100.1.1"))
                    {
                        string conv = split[i].Replace("OID.0.9.2342.19200300.100.1.1", "UID");
                        // Each UID piece is inserted at position 0, so with several of them the
                        // last one found ends up first. The separating comma is added only when
                        // text already follows it.
                        if (!String.IsNullOrEmpty(convertedStr))
                        {
                            //最初ではなく他のがあったら区切り文字も付ける
                            conv += ",";
                        }
                        //変換したものを前に足す
                        convertedStr = convertedStr.Insert(0, conv);
                    }
                    else
                    {
                        if (!String.IsNullOrEmpty(convertedStr))
                        {
                            //最初ではなく他のがあったら区切り文字も付ける
                            convertedStr += ",";
                        }
                        //後ろに足す
                        convertedStr += split[i];
                    }
                }

                strResult = convertedStr;

            }
            finally
            {
                // There is no catch here. A null dnstr propagates to the constructor, whose
                // handler reports it as 537329665; the finally block only writes the EXIT trace.
                S1CLCMLog.trace(className_, 
                    methodName, 
                    0, 
                    "EXIT");
            }

            return strResult;
        }

        /// <summary>
        /// 署名アルゴリズム取り出しメソッド
        /// </summary>
        /// <param name="signatureAlgorithm">署名アルゴリズム</param>
        /// <param name="digestAlgorithm">ダイジェストアルゴリズム</param>
        /// <remarks>
        /// 証明書から取り出した文字列は沿った処理をして、引数で返す
        /// </remarks>
        internal void getSignatureAlgorithm(out PelvitiaFFST.ESig.ESigConstants.SIGNATURE_ALGORITHM signatureAlgorithm, out PelvitiaFFST.ESig.ESigConstants.DIGEST_ALGORITHM digestAlgorithm)
        {
            // Both out parameters are assigned on every path that returns; every other path
            // throws.
            className_ = this.GetType().Name;
            string methodName = "GetSignatureAlgorithm";

            S1CLCMLog.trace(className_, 
                methodName, 
                0, 
                "ENTER");

            string SigAlgStr = null;
            string SigOid = null;
            
            try
            {
                //証明書がnullの時
                if (cert_ == null)
                {
                    string errStr = "cert_ is null.";
                    //ログにエラーを書きS1CLOAExceptionを投げるのは、端末処理実行時の予期しない
                    //エラーにあたる
                    S1CLCMLog.error(className_, 
                        methodName, 
                        1,
                        537329665L, 
                        errStr);
                    throw new S1CLOAException(
                        537329665L,
                        S1CLOAErrorManager.GetMessage(
                            537329665L));
                }


                // A failure to build the X509Certificate2 from cert_ is reported as 537329665 by
                // the generic handler.
                X509Certificate2 cert = new X509Certificate2(cert_);

                //証明書から署名アルゴリズムを取る
                SigAlgStr = cert.SignatureAlgorithm.FriendlyName;
                SigOid = cert.SignatureAlgorithm.Value;

                //ログを残す
                string log = string.Format("X509Certificate2 SignatureAlgorithm Name:{0}  Value:{1}", SigAlgStr, SigOid);
                S1CLCMLog.trace(className_, methodName, 0, log);


                // Matching is exact and case-sensitive on the friendly name, and SHA-1 is the
                // digest for both sha1RSA and sha1DSA. A null friendly name throws on Equals and
                // ends as 537329665.
                if (SigAlgStr.Equals("sha256RSA"))
                {
                    signatureAlgorithm = PelvitiaFFST.ESig.ESigConstants.SIGNATURE_ALGORITHM.SHA256_RSA;
                    digestAlgorithm = PelvitiaFFST.ESig.ESigConstants.DIGEST_ALGORITHM.ALGORITHM_SHA256;
                }
                else if (SigAlgStr.Equals("sha1RSA"))
                {
                    signatureAlgorithm = PelvitiaFFST.ESig.ESigConstants.SIGNATURE_ALGORITHM.SHA1_RSA;
                    digestAlgorithm = PelvitiaFFST.ESig.ESigConstants.DIGEST_ALGORITHM.ALGORITHM_SHA1;
                }
                else if (SigAlgStr.Equals("sha384RSA"))
                {
                    signatureAlgorithm = PelvitiaFFST.ESig.ESigConstants.SIGNATURE_ALGORITHM.SHA384_RSA;
                    digestAlgorithm = PelvitiaFFST.ESig.ESigConstants.DIGEST_ALGORITHM.ALGORITHM_SHA384;
                }
                else if (SigAlgStr.Equals("sha512RSA"))
                {
                    signatureAlgorithm = PelvitiaFFST.ESig.ESigConstants.SIGNATURE_ALGORITHM.SHA512_RSA;
                    digestAlgorithm = PelvitiaFFST.ESig.ESigConstants.DIGEST_ALGORITHM.ALGORITHM_SHA512;
                }
                else if (SigAlgStr.Equals("md5RSA"))
                {
                    signatureAlgorithm = PelvitiaFFST.ESig.ESigConstants.SIGNATURE_ALGORITHM.MD5_RSA;
                    digestAlgorithm = PelvitiaFFST.ESig.ESigConstants.DIGEST_ALGORITHM.ALGORITHM_MD5;
                }
                else if (SigAlgStr.Equals("sha1DSA"))
                {
                    signatureAlgorithm = PelvitiaFFST.ESig.ESigConstants.SIGNATURE_ALGORITHM.SHA1_DSA;
                    digestAlgorithm = PelvitiaFFST.ESig.ESigConstants.DIGEST_ALGORITHM.ALGORITHM_SHA1;
                }
                else
                {
                    //未サポートアルゴリズム
                    string errStr = string.Format("Signature Algorithm {0} is currently not supported.", SigAlgStr);
                    // Any other name, for example sha256ECDSA, is logged with step 1 and raised as
                    // 537001989 with no inner exception.
                    S1CLCMLog.error(className_, 
                        methodName, 
                        1,
                        537001989L, 
                        errStr);
                    throw new S1CLOAException(
                        537001989L,
                        S1CLOAErrorManager.GetMessage(
                            537001989L));
                }
            }
            catch(S1CLOAException)
            {
                // An S1CLOAException raised above is rethrown untouched, so it keeps its code and
                // is not logged a second time.
                throw;
            }
            catch (Exception ex)
            {
                S1CLCMLog.error(className_, 
                        methodName, 
                        2,
                        537329665L,
                        ex.ToString());

                //端末処理実行時に予期しないエラー
                throw new S1CLOAException(
                    537329665L,
                    S1CLOAErrorManager.GetMessage(
                        537329665L), 
                        ex);
            }
        

            // The EXIT trace is reached only when a supported algorithm was found.
            S1CLCMLog.trace(className_, 
                methodName, 
                0, 
                "EXIT");
        }

	}
}
