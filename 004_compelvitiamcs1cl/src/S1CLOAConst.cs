using System;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// 定数クラス
    /// </summary>
    public class S1CLOAConst
    {
        /// <summary>
        /// 関係機関コード
        /// </summary>
        public const String PARTYCODE = "dantaiCode";
        /// <summary>
        /// 申請子手続ＩＤ
        /// </summary>
        public const String PROCID = "tetsuzukiShikibetsushi";
        /// <summary>
        /// 申請子手続バージョン番号
        /// </summary>
        public const String PROCVL = "tetsuzukiVersion";
        /// <summary>
        /// クライアントアプリケーション用様式バージョン
        /// </summary>
        public const String OFFICESTYLEVL = "officeYoushikiVersion";
        /// <summary>
        /// クライアントアプリケーションバージョン
        /// </summary>
        public const String CLIENTVL = "clientAppVersion";
        /// <summary>
        /// 連携種別
        /// </summary>
        public const String COOPERATIONKIND = "renkeiShubetsu";
        /// <summary>
        /// 受付番号
        /// </summary>
        public const String ARRIVENUM = "toutatsuBangou";
        /// <summary>
        /// 動詞
        /// </summary>
        public const String VERB = "uji.verb";
        /// <summary>
        /// ユーザID
        /// </summary>
        public const String USERID = "userId";
        /// <summary>
        /// パスワード
        /// </summary>
        public const String PASSWORD = "password";
        /// <summary>
        /// 問い合わせ番号
        /// </summary>
        public const String INQUIRYNUM = "toiawaseBangou";
        /// <summary>
        /// 強制ログインフラグ
        /// </summary>
        public const String FORCEDLOGIN = "kyouseiLoginFlag";
        /// <summary>
        /// 通信欄
        /// </summary>
        public const String CORRESPONDENCECOLMN = "tsuushinran";
        /// <summary>
        /// メール送信フラグ
        /// </summary>
        public const String MAILSEND = "mailHasshinFlag";
        /// <summary>
        /// メールタイトル
        /// </summary>
        public const String MAILTITLE = "mailTitle";
        /// <summary>
        /// メール本文
        /// </summary>
        public const String MAILTEXT = "mailHombun";
        /// <summary>
        /// 申請書XML
        /// </summary>
        public const String SHINSEISHOXML = "shinseishoXML";
        /// <summary>
        /// クライアントアプリケーション統合申請書XML
        /// </summary>
        public const String OFFICESHINSEISHO = "officeShinseisho";
        /// <summary>
        /// 委任状登録証
        /// </summary>
        public const String ININJOUTOUROKUSHOU = "ininjouTourokushou";
        /// <summary>
        /// メッセージ
        /// </summary>
        public const String MESSAGE = "message";

    }
}
