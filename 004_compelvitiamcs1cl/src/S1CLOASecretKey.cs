using System;
using PelvitiaFFST.ESig;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// 秘密鍵(パスワード、ICカードの署名用秘密鍵のパスワード)クラス
    /// </summary>
    public class S1CLOASecretKey
    {
        /// <summary>
        /// クラス名
        /// </summary>
        private String className_;

        /// <summary>
        /// 秘密鍵
        /// </summary>
        private ESigKey key_;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="key">秘密鍵</param>
        internal S1CLOASecretKey(ESigKey key)
        {
            // The type holds a key object only and does nothing with it besides returning it to
            // other code in this library.
            className_ = this.GetType().Name;
            key_ = key;
        }

        /// <summary>
        /// 秘密鍵
        /// </summary>
        /// <returns>秘密鍵</returns>
        internal ESigKey Key
        {
            get
            {
                return key_;
            }
        }
    }
}
