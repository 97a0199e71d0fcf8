/*
 * Holds a list of PelvitiaFFST certificates and hands them out by index as S1CLOACert objects. The
 * constructor adds the given collection's items to its own ArrayList, so adding to or removing
 * from the source collection later does not change this list. The indexer builds a new S1CLOACert
 * on each access.
 */
using System;
using System.Collections.Generic;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// 電子証明書リスト
    /// </summary>
    public class S1CLOACertList
    {
        /// <summary>			
        /// クラス名称
        /// </summary>	
        private string className_;

        /// <summary>
        /// 証明書リスト
        /// </summary>
        private System.Collections.ArrayList certs_;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="certs">証明書リスト</param>
        internal S1CLOACertList(System.Collections.ICollection certs)
        {
            certs_ = new System.Collections.ArrayList();
            // A null or empty collection gives an empty list with Count 0.
            if (certs != null && certs.Count > 0)
            {
                certs_.AddRange(certs);
            }
        }

        /// <summary>
        /// Each read creates a new S1CLOACert, so two reads of the same index return different
        /// objects. An index outside 0 to Count-1, an item that is not an ESigCert, or a failure in
        /// the S1CLOACert constructor is reported as 537329665, with the original as the inner
        /// exception.
        /// </summary>
        public S1CLOACert this[Int32 index]
        {
            get
            {
                // For an indexer getter, reflection returns the accessor name get_Item.
                string methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
                S1CLCMLog.trace(className_, 
                    methodName, 
                    0, 
                    "ENTER");

                S1CLOACert s1cert = null;

                try
                {
                    s1cert = new S1CLOACert((PelvitiaFFST.ESig.ESigCert)certs_[index]);
                }
                catch (S1CLOAException ex)
                {
                    S1CLCMLog.error(className_,
                        methodName,
                        1,
                        537329665L,
                        ex.ToString());

                    //端末処理実行エラーが発生(電子証明書取得)
                    throw new S1CLOAException(
                        537329665L,
                        S1CLOAErrorManager.GetMessage(
                            537329665L),
                        ex);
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
                S1CLCMLog.trace(className_, 
                    methodName, 
                    0, 
                    "EIXT");

                return s1cert;
            }

        }

        /// <summary>
        /// リスト件数
        /// </summary>
        public int Count
        {
            get
            {
                return certs_.Count;
            }
        }


    }
}
