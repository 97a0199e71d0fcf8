/*
 * Holds the ESigKey that S1CLOACipher.getPrivateKey produces, so it can be passed back to
 * restoreSecretKey; the internal constructor and getter keep the raw key inside this assembly.
 */
using PelvitiaFFST.ESig;

namespace com.pelvitia.mc.s1.cl
{
	/// <summary>用于解密秘密密钥和磁盘ID的私钥。</summary>
    public class S1CLOAPrivateKey
    {
        /// <summary>
        /// クラス名(クラスのTYPE_NAMEをセットする)
        /// トレース出力用に使用する変数
        /// </summary>
        private string className_ = null;
		
        /// <summary>ESigKey的实例</summary>
        internal ESigKey Key
        {
            get
            {
                return key_;
            }
        }
        private ESigKey key_;
        
		/// <summary>构造函数</summary>
        internal S1CLOAPrivateKey(ESigKey key)
        {
            className_ = this.GetType().Name;
            key_ = key;
        }

    }
}
