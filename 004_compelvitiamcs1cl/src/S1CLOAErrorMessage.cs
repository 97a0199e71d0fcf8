/*
 * Maps numeric error codes to Japanese message texts for the exceptions raised throughout this
 * namespace. The table is filled once in the constructor and only read afterwards through
 * GetMessage. S1CLOAErrorManager holds a single static instance and forwards every lookup to it.
 */
using System;
using System.Collections;

namespace com.pelvitia.mc.s1.cl
{
	/// <summary>
	/// API統合用エラー管理クラス
	/// </summary>
	internal class S1CLOAErrorMessage
	{
        /// <summary>
        /// クラス名
        /// </summary>
        private const String className_ = "S1CLOAErrorMessage";

        /// <summary>
        /// メッセージコード管理テーブル
        /// </summary>
        private Hashtable messageTbl;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        internal S1CLOAErrorMessage()
        {
            //メッセージコード管理テーブル生成
            CreateMessageTable();
        }

        /// <summary>
        /// メッセージコード管理テーブル作成
        /// </summary>
        private void CreateMessageTable()
        {
            //メッセージコード管理テーブル
            messageTbl = new Hashtable();		//空のハッシュテーブルを作成する

            //==以下 API専用メッセージ==	

            messageTbl.Add(536936449L, "RSA秘密鍵の取得に失敗しました。");
            // Keys are boxed long values. Adding a code twice makes Hashtable.Add throw, which
            // would stop the static instance in S1CLOAErrorManager from being created.
            messageTbl.Add(536936450L, "共通鍵の復元に失敗しました。");
            messageTbl.Add(536936451L, "復号対象ファイルの取得に失敗しました。");
            messageTbl.Add(536936452L, "ファイルの復号に失敗しました。");
            messageTbl.Add(536936453L, "共通鍵ファイルの取得に失敗しました。");
            messageTbl.Add(537001985L, "証明書リストの取得に失敗しました。");
            messageTbl.Add(537001986L, "XML署名の作成に失敗しました。");
            // The {0} in this text is filled with the attachment path by string.Format in
            // S1CLOADataSendReq.
            messageTbl.Add(537001987L, "添付ファイル({0})を取得できませんでした。");
            messageTbl.Add(537001988L, "委任状登録証ファイルを取得できませんでした。");
            messageTbl.Add(537001989L, "発行先名のユーザIDの取得に失敗しました。");
             //==以下 基盤共通==	
            messageTbl.Add(
                   537067521L, 
                   "サーバとの接続に失敗しました。");
            messageTbl.Add(
                   537067522L, 
                   "プロキシ認証に失敗しました。");
             messageTbl.Add(
                    537133057L,
                    "階層化XMLファイルの取得に失敗しました。");
            messageTbl.Add(
                537133058L,
                "構成管理情報の作成に失敗しました。");
            // 537329665 is the general internal error used by most catch-all handlers in these
            // classes.
            messageTbl.Add(
                537329665L, 
                "その他内部エラーが発生しました。");

        }

        /// <summary>
        /// メッセージ取得
        /// </summary>
        /// <param name="messageCode">エラーコード</param>
        /// <returns>エラーメッセージ</returns>
        internal string GetMessage(long messageCode)
        {
            String methodName = "GetMessage";

            S1CLCMLog.trace(className_, 
                methodName, 
                0, 
                "ENTER");

            string strResult = null;
            //メッセージ取得
            try
            {
                // Because messageCode is a long, the key is a boxed long that matches the keys
                // added above. An unknown code returns null instead of throwing, so callers then
                // build an exception with a null message.
                strResult = (string)messageTbl[messageCode];
            }
            catch (ArgumentNullException ex)
            {
                string strMsg =
                    (string)messageTbl[537329665] +
                    "ArgumentNullException:" +
                    ex.Message;
                S1CLOAException exb = new S1CLOAException(
                537329665L,
                   strMsg,
                   ex);

                S1CLCMLog.error(
                    className_,
                    methodName,
                    1,
                    537329665L,
                    strMsg);

                throw exb;
            }
            catch (NotSupportedException ex)
            {
                string strMsg =
                    (string)messageTbl[537329665] +
                    "NotSupportedException:" +
                    ex.Message;

                S1CLOAException exb = new S1CLOAException(
                537329665L,
                   strMsg,
                   ex);

                S1CLCMLog.error(
                    className_,
                    methodName,
                    1,
                    537329665L,
                    strMsg);
                throw exb;
            }

            S1CLCMLog.trace(className_, 
                methodName, 
                0, 
                "EXIT");
            return strResult;
        }
	}
}
