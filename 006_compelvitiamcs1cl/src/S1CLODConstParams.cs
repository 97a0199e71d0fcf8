using System;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// メッセージコード。各コードは同じ名前の設定 (Properties.Settings) にメッセージを持ちます。
    /// </summary>
    internal static class S1CLODConstParams
    {
        /// <summary>起動パラメタに不正な引数が含まれていた (戻り値 5)</summary>
        public const String MSG_CODE_PARAM_SETTING_ERROR = "S1CLM3025E";
        /// <summary>app.config のフォルダ名の設定が不正</summary>
        public const String MSG_CODE_KCPS_READ_APP_CONF_ERROR = "S1CLM3901E";
        /// <summary>暗号化通知書類ファイルを読み込めない</summary>
        public const String MSG_KCPS_FILE_ERROR = "S1CLM3001E";
        /// <summary>暗号化通知書類ファイルが選ばれなかった</summary>
        public const String MSG_CODE_NOTCHOSE_ENCRYPT_NOTIFY_PATH = "S1CLM3012W";
        /// <summary>セッションIDが無い</summary>
        public const String MSG_CODE_PARAM_NO_SESSIONID = "S1CLM3026E";
        /// <summary>通信の準備 (プロキシ) ができない</summary>
        public const String MSG_CODE_KCPS_CANT_INITIALIZE = "S1CLM3027E";
        /// <summary>証明書が正しくない (戻り値 34)</summary>
        public const String MSG_CODE_KCPS_INVALID_CERT = "S1CLM3005E";
        /// <summary>予期しないエラー (戻り値 -1)</summary>
        public const String MSG_CODE_KCPS_UNKNOWN_ERROR = "S1CLM3992E";
        /// <summary>解凍先フォルダを作成できない</summary>
        public const String MSG_CODE_FOLDER_CREATE_ERROR = "S1CLM3006E";
        /// <summary>解凍先フォルダが選ばれなかった</summary>
        public const String MSG_CODE_NOTCHOSEN_URA_FLDR = "S1CLM3013W";
        /// <summary>復号したデータを一時ファイルに書けない</summary>
        public const String MSG_CODE_CMSFILE_WRITE_ERROR = "S1CLM3007E";
        /// <summary>復号と解凍が終わった</summary>
        public const String MSG_CODE_KCPS_FINISHED = "S1CLM3015I";
        /// <summary>取り出せるファイルが無かった</summary>
        public const String MSG_CODE_KCPS_FINISHED_WITH_ZIP_ERROR = "S1CLM3016E";
        /// <summary>エラー情報出力先ファイル名が無い</summary>
        public const String MSG_CODE_KCPS_FILEPATH_NOT_FOUND = "S1CLM3017W";
        /// <summary>エラー情報ファイルを書けない</summary>
        public const String MSG_KCPS_FILE_WRITE_ERROR = "S1CLM3018E";
        /// <summary>復号に使える証明書が無い</summary>
        public const String MSG_CODE_KCPS_NOT_FOUND_CERT = "S1CLM3034E";
        /// <summary>通知書類に宛先の情報が無い</summary>
        public const String MSG_CODE_KCPS_NOT_FOUND_RECIPIENTIF = "S1CLM3036E";
    }
}
