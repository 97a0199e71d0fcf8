using System;

namespace com.pelvitia.mc.s1.cl
{
	/// <summary>
	/// API統合用業務例外
	/// </summary>
	public class S1CLOAException : Exception
	{
        /// <summary>
        /// 例外コード
        /// </summary>
        private long code_;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="code">例外コード</param>
        /// <param name="message">メッセージ</param>
        /// <param name="causeException">元例外</param>
        public S1CLOAException(
            long code,
            string message,
            Exception causeException)
            : base(message, causeException)
        {
                // The code is kept apart from the message so callers can branch on Code. Messages
                // come from S1CLOAErrorManager by the same code.
                this.code_ = code;
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="code">例外コード</param>
        /// <param name="message">メッセージ</param>
        public S1CLOAException(
            long code,
            string message)
            : base(message)
        {
                // Used where there is no underlying exception to chain.
                this.code_ = code;
        }

        /// <summary>
        /// 例外コード属性値
        /// </summary>
        public long Code
        {
            get
            {
                return code_;
            }
        }
	}
}
