namespace com.pelvitia.mc.s1.cl
{
	/// <summary>
	/// API統合用エラー管理
	/// </summary>
	internal class S1CLOAErrorManager
	{
        /// <summary>
        /// エラーメッセージ定数文字列のハッシュテーブル
        /// </summary>
        private static S1CLOAErrorMessage m_errMsg = new S1CLOAErrorMessage();

        /// <summary>
        /// メッセージ取得
        /// </summary>
        /// <param name="messageCode">エラーコード</param>
        /// <returns>エラーメッセージ</returns>
        internal static string GetMessage(long messageCode)
        {
            // One message table is shared by all callers, and an unknown code returns null.
            return m_errMsg.GetMessage(messageCode);
        }
	}
}
