using System;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// 例外用クラス
    /// </summary>
    class S1CLOCException : Exception
    {
        //--- フィールド --------------------------------------------
        private string code_ = "0";
        //--- プロパティ --------------------------------------------
        /// <summary>
        /// Code属性を取得します。
        /// </summary>
        public string Code
        {
            // Holds "0" until the constructor sets it. It is always set because the only
            // constructor takes a code.
            get { return code_; }
        }
        //--- コンストラクタ ------------------------------------------------------
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="code">エラーコード</param>
        /// <param name="message">エラーメッセージ</param>
        public S1CLOCException(string code, string message)
            : base(message)
        {
            code_ = code;
        }
    }
}
