/*
 * Sends the text typed into the multiline box as a registration request and reports the outcome
 * through DialogResult, ErrorCode and ErrorMessage. The caller sets ServletUrl, SessionID,
 * CookieCollection and Proxy beforehand, because btnOK_Click copies those fields into a new
 * S1CLOACorrespondenceReq on every press. Cookies returned by the request replace the stored
 * collection, which the caller can read back. The last character of the result code picks the
 * path: W asks whether to continue, E or S aborts, and anything else counts as success. Silent
 * mode hides every message box, and ignore mode answers a warning with Yes when no box is shown.
 */
using System;
using System.Timers;
using System.Windows.Forms;
using System.Net;
using com.pelvitia.mc.s1.cl.Properties;

namespace com.pelvitia.mc.s1.cl
{
    public partial class S1CLOCCorrespondenceCtrl : Form
    {
        #region コードの定義

        // エラーコードを定義
        private string errorCode_;

        // エラーメッセージを定義
        protected string errorMessage_;

        // Success時のコード
        private const string SUCCESS_CODE = "0";

        // Error時のコード
        private const string ERROR_CODE = "E";

        // Warning時のコード
        private const string WARN_CODE = "W";

        // サーバーError時のコード
        private const string SERVER_ERROR_CODE = "S";

        #endregion

        #region 変数の宣言

        // 対象のメッセージ
        private const string MESSAGE = "URL　{0}\n\nコード：{1}\n\n{2}";

        // クラス名
        private string className_;

        // サーブレットのURL
        private string servletUrl_;

        // セッションID
        private string sessionId_;

        // プロキシ
        private WebProxy proxy_;

        // cookieCollection
        private System.Net.CookieCollection cookieCollection_;

        /// <summary>
        /// サイレントモート
        /// false:表示
        /// true:非表示
        /// </summary>
        protected bool isSilentMode_;

        /// <summary>
        /// ダイアログ無効モード
        /// false:ダイアログを表示する
        /// true:ダイアログを表示しない
        /// </summary>
        protected bool isIgnoreMode_;

        #endregion

        #region コンストラクタ

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public S1CLOCCorrespondenceCtrl()
        {
            // クラス名
            className_ = this.GetType().Name;

            // メソッド名
            string methodName_ = nameof(S1CLOCCorrespondenceCtrl);

            // ログ出力
            S1CLCMLog.trace(className_, methodName_, 0, "ENTER");

            // Any failure while building the controls is logged and rethrown as S1CLOCException
            // with S1CLM0992E and its settings text, so no half-built form reaches the caller. The
            // silent and ignore flags are copied from S1CLOCMainCtrl only once, here, so later
            // changes there do not reach this instance.
            try
            {
                // InitializeComponent
                InitializeComponent();
                // 初期化を行う
                // レスポンスコードに「0」を設定する
                errorCode_ = SUCCESS_CODE;

                // isSilentMode_の値（S1CLOCMainCtrlの値）を設定
                isSilentMode_ = S1CLOCMainCtrl.IsSilentMode;

                // isIgnoreMode_の値（S1CLOCMainCtrlの値）を設定
                isIgnoreMode_ = S1CLOCMainCtrl.IsIgnoreMode;


                // No is the starting result and is also what a plain cancel reports. It means the
                // request was not sent or was declined; failures use Cancel or Abort.
                DialogResult = System.Windows.Forms.DialogResult.No;

            }
            catch (Exception ex)
            {
                // メッセージコード
                string messageCode = "S1CLM0992E";

                // システムエラーメッセージ
                string errorMessage = Settings.Default[messageCode].ToString();

                // エラーログ（エラーを引き継ぐ）
                S1CLCMLog.error(className_, methodName_, 1, messageCode, ex.Message);

                // 処理中断
                throw new S1CLOCException(messageCode, errorMessage);

            }

            // ログ出力
            S1CLCMLog.trace(className_, methodName_, 0, "EIXT");
        }

        #endregion

        #region イベント処理の変数

        /// <summary>
        /// キャンセルボタンの押下処理実行
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {

            // メソッド名
            string methodName_ = nameof(btnCancel_Click);

            // ログ出力
            S1CLCMLog.trace(className_, methodName_, 0, "ENTER");

            // A normal cancel reports No. The Cancel result appears only when this handler itself
            // fails, for example through an S1CLOCException from buttonEnable.
            try
            {
                // ボタンの活性・非活性の設定
                buttonEnable(false);

                // 処理結果（呼び出し元で処理の判定用に利用）
                DialogResult = System.Windows.Forms.DialogResult.No;

                // ウィンドウを閉じる
                Close();

                // ボタンの活性・非活性の設定
                buttonEnable(true);

            }
            catch (S1CLOCException ex)
            {
                // エラーログ
                S1CLCMLog.error(className_, methodName_, 1, 0, ex.Message);

                // サイレントモードでない場合
                if (!isSilentMode_)
                {
                    // エラーの場合、エラーメッセージを表示し、ダイアログを閉じる
                    MessageBox.Show(String.Format(MESSAGE, labUrlStr_.Text, ex.Code, ex.Message), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

                // 処理結果
                DialogResult = System.Windows.Forms.DialogResult.Cancel;

                // 共通のエラーコードを設定する
                errorCode_ = ex.Code;

                // ウィンドウを閉じる
                Close();

                // Leaves without the EXIT trace, and the buttons are not re-enabled on this path.
                return;
            }
            catch (Exception ex)
            {
                // メッセージコード
                string messageCode = "S1CLM0992E";

                // システムエラーメッセージ
                string errorMessage = Settings.Default[messageCode].ToString();

                // エラーログ（エラーを引き継ぐ）
                S1CLCMLog.error(className_, methodName_, 2, messageCode, ex.Message);

                // サイレントモードでない場合
                if (!isSilentMode_)
                {
                    // エラーの場合、エラーメッセージを表示し、ダイアログを閉じる
                    MessageBox.Show(String.Format(MESSAGE, labUrlStr_.Text, messageCode, errorMessage), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

                // 処理結果
                DialogResult = System.Windows.Forms.DialogResult.Cancel;

                // 共通のエラーコードを設定する
                errorCode_ = messageCode;

                // ウィンドウを閉じる
                Close();

                // Other exceptions reach the user and ErrorCode as S1CLM0992E with its settings
                // text; ex.Message goes only to the log.
                return;
            }

            // ログ出力
            S1CLCMLog.trace(className_, methodName_, 0, "EIXT");

        }

        /// <summary>
        /// 次へボタンの押下処理実行
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {

            // メソッド名
            string methodName_ = nameof(btnOK_Click);

            // ログ出力
            S1CLCMLog.trace(className_, methodName_, 0, "ENTER");

            // A fresh request object is built on each press with the timeout from settings plus
            // the URL, proxy, session ID and cookies the caller set. Any of these that were never
            // set are passed on as null.
            try
            {

                // 送達番号登録リクエストオブジェクト
                S1CLOACorrespondenceReq correspondence = null;

                // レスポンスデータオブジェクト
                S1CLOAResponseData responseData = null;

                //ボタンの活性・非活性の設定
                buttonEnable(false);

                // 送達番号登録リクエストオブジェクトを生成
                correspondence = new S1CLOACorrespondenceReq();

                // タイムアウト値
                correspondence.TimeOut = Settings.Default.WebRequest_TimeOut;

                // サーブレットURLを設定する
                correspondence.ServletURL = servletUrl_;

                // プロキシ
                correspondence.Proxy = proxy_;

                // セッションIDを設定
                correspondence.SessionID = sessionId_;

                // クッキーを設定
                correspondence.CookieCollection = cookieCollection_;

                // 送達番号登録リクエストを実行する
                responseData = correspondence.request(txbColmn_.Text);

                // 後で利用するのでクッキーを取得しておく
                if (correspondence.CookieCollection != null)
                {
                    // Only a non-null collection replaces the stored one. A request that returns
                    // no cookies keeps the previous set for the next attempt and for the
                    // CookieCollection getter.
                    cookieCollection_ = correspondence.CookieCollection;
                }

                // 送達番号登録リクエストがWarningの場合
                if (responseData.kekkaCode.EndsWith(WARN_CODE))
                {
                    // 選択された結果（Warning・Ignore時使用）
                    DialogResult clickMode = System.Windows.Forms.DialogResult.No;

                    // Ignoreの場合、ダイアログの選択値を「はい」で返す
                    if (isIgnoreMode_)
                    {
                        // Ignore mode's Yes only matters when silent, because a visible box
                        // overwrites clickMode with the user's answer. Silent without ignore
                        // leaves No, which declines the warning.
                        clickMode = System.Windows.Forms.DialogResult.Yes;
                    }

                    // サイレントモードでない場合
                    if (!isSilentMode_)
                    {
                        // Warningの場合、メッセージを表示し、ダイアログを閉じる
                        clickMode = MessageBox.Show(String.Format(MESSAGE, labUrlStr_.Text, responseData.kekkaCode, responseData.shousaiJouhou["message"]), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
                    }

                    // Declining records the server's code and message and closes the form.
                    // Choosing Yes skips this block, so errorCode_ and errorMessage_ keep their
                    // earlier values.
                    if (clickMode == System.Windows.Forms.DialogResult.No)
                    {
                        // ErrorCode then holds the server's warning code, still ending in W, not a
                        // local code such as S1CLM0015E.
                        errorCode_ = responseData.kekkaCode;
                        // errorMessage_ is written only here and in the error branch. The
                        // exception handlers set errorCode_ alone, so after an exception
                        // ErrorMessage is still null unless one of these branches set it before.
                        errorMessage_ = (string)responseData.shousaiJouhou["message"];
                        // ウィンドウを閉じる
                        Close();
                    }

                    // 処理結果（「いいえ」を選択された場合、クローズ）
                    DialogResult = clickMode;

                    //ボタンの活性・非活性の設定
                    buttonEnable(true);

                    // DialogResult is already the chosen Yes or No and the buttons are enabled
                    // again. The EXIT trace is skipped.
                    return;
                }

                // 送達番号登録リクエストがErrorまたはServer Errorの場合
                else if (responseData.kekkaCode.EndsWith(ERROR_CODE) || responseData.kekkaCode.EndsWith(SERVER_ERROR_CODE))
                {
                    // サイレントモードでない場合
                    if (!isSilentMode_)
                    {
                        // エラーの場合、エラーメッセージを表示し、ダイアログを閉じる
                        MessageBox.Show(String.Format(MESSAGE, labUrlStr_.Text, responseData.kekkaCode, responseData.shousaiJouhou["message"]), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }

                    // エラーログ
                    S1CLCMLog.error(className_, methodName_, 1, responseData.kekkaCode, (string)responseData.shousaiJouhou["message"]);

                    // 処理結果
                    DialogResult = System.Windows.Forms.DialogResult.Abort;
                    
                    // E and S are handled alike: logged even in silent mode, reported as Abort,
                    // and the server's code and message kept for ErrorCode and ErrorMessage.
                    errorCode_ = responseData.kekkaCode;
                    errorMessage_ = (string)responseData.shousaiJouhou["message"];

                    // ウィンドウを閉じる
                    Close();

                    //ボタンの活性・非活性の設定
                    buttonEnable(true);

                    // Only the last character is tested. A code ending in anything but W, E or S,
                    // for example 0, falls through to the success branch, which sets OK and leaves
                    // errorCode_ at its initial 0.
                    return;
                }

                // 送達番号登録リクエストがSuccessの場合
                else
                {
                    // 処理結果
                    DialogResult = System.Windows.Forms.DialogResult.OK;

                    // ウィンドウを閉じる
                    Close();

                    //ボタンの活性・非活性の設定
                    buttonEnable(true);
                }

            }
            catch (S1CLOAException ex)
            {
                // エラーログ
                S1CLCMLog.error(className_, methodName_, 1, "S1CLM0015E", Settings.Default["S1CLM0015E"].ToString());
                // The settings text and the exception's own message are logged as two entries
                // under S1CLM0015E. Only the settings text is shown to the user.
                S1CLCMLog.error(className_, methodName_, 1, "S1CLM0015E", ex.Message);

                // サイレントモードでない場合
                if (!isSilentMode_)
                {
                    // エラーの場合、エラーメッセージを表示し、ダイアログを閉じる
                    MessageBox.Show(String.Format(MESSAGE, labUrlStr_.Text, "S1CLM0015E", Settings.Default["S1CLM0015E"].ToString()), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                // 処理結果
                DialogResult = System.Windows.Forms.DialogResult.Cancel;

                // 共通のエラーコードを設定する
                errorCode_ = "S1CLM0015E";

                // ウィンドウを閉じる
                Close();

                // An S1CLOAException becomes Cancel with ErrorCode S1CLM0015E. Unlike the
                // result-code branches, the buttons stay disabled and errorMessage_ is left unset.
                return;
            }
            catch (S1CLOCException ex)
            {
                // エラーログ
                S1CLCMLog.error(className_, methodName_, 2, 0, ex.Message);

                // サイレントモードでない場合
                if (!isSilentMode_)
                {
                    // エラーの場合、エラーメッセージを表示し、ダイアログを閉じる
                    MessageBox.Show(String.Format(MESSAGE, labUrlStr_.Text, ex.Code, ex.Message), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

                // 処理結果
                DialogResult = System.Windows.Forms.DialogResult.Cancel;

                // 共通のエラーコードを設定する
                errorCode_ = ex.Code;

                // ウィンドウを閉じる
                Close();

                // An S1CLOCException keeps its own code and message, and both are shown and
                // stored. This is the path a buttonEnable failure takes.
                return;
            }
            catch (Exception ex)
            {
                // エラーログ
                S1CLCMLog.error(className_, methodName_, 3, "S1CLM0015E", Settings.Default["S1CLM0015E"].ToString());
                // Any other exception, such as a null response or a null result code, is reported
                // exactly like S1CLOAException under S1CLM0015E.
                S1CLCMLog.error(className_, methodName_, 3, "S1CLM0015E", ex.Message);

                // サイレントモードでない場合
                if (!isSilentMode_)
                {
                    // エラーの場合、エラーメッセージを表示し、ダイアログを閉じる
                    MessageBox.Show(String.Format(MESSAGE, labUrlStr_.Text, "S1CLM0015E", Settings.Default["S1CLM0015E"].ToString()), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

                // 処理結果
                DialogResult = System.Windows.Forms.DialogResult.Cancel;

                // 共通のエラーコードを設定する
                errorCode_ = "S1CLM0015E";

                // ウィンドウを閉じる
                Close();

                // Only the success branch gets past the try and reaches the EXIT trace.
                return;
            }

            // ログ出力
            S1CLCMLog.trace(className_, methodName_, 0, "EIXT");
        }

        #endregion

        #region 関数宣言

        /// <summary>
        /// ボタンの活性・非活性の設定
        /// </summary>
        /// <param name="enabled"></param>
        private void buttonEnable(bool enabled)
        {
            // メソッド名
            string methodName_ = nameof(buttonEnable);

            // ログ出力
            S1CLCMLog.trace(className_, methodName_, 0, "ENTER");

            // If the first assignment throws, the second never runs. The failure is rethrown as
            // S1CLOCException S1CLM0992E for the click handlers to catch.
            try
            {
                // ボタンの活性・非活性の設定
                btnCancel.Enabled = enabled;
                btnOK.Enabled = enabled;
            }
            catch (Exception ex)
            {

                // メッセージコード
                string messageCode = "S1CLM0992E";

                // システムエラーメッセージ
                string errorMessage = Settings.Default[messageCode].ToString();

                // エラーログ（エラーを引き継ぐ）
                S1CLCMLog.error(className_, methodName_, 1, messageCode, ex.Message);

                // 処理中断
                throw new S1CLOCException(messageCode, errorMessage);

            }

            // ログ出力
            S1CLCMLog.trace(className_, methodName_, 0, "EIXT");
        }

        /// <summary>
        /// エラーコードを返す
        /// </summary>
        public string ErrorCode
        {
            // Holds 0 after construction and is overwritten only by a declined warning, an error
            // result or an exception.
            get
            {
                return errorCode_;
            }
        }

        /// <summary>
        /// エラーメッセージを返す
        /// </summary>
        public string ErrorMessage
        {
            get
            {
                return errorMessage_;
            }
        }

        /// <summary>
        /// サーブレットのURLをセットする
        /// </summary>
        public string ServletUrl
        {
            // Write-only. The label text set here is the URL placed as {0} in every message box,
            // so boxes shown before it is set display the designer's initial label text.
            set
            {
                // サーブレットにURLをセットする
                servletUrl_ = value;

                // ラベルにURLをセットする
                this.labUrlStr_.Text = servletUrl_;
            }
        }

        /// <summary>
        /// SessionIDをセットする
        /// </summary>
        public string SessionID
        {
            // Passed unchanged to each request; nothing in this form updates it from the response.
            get
            {
                return sessionId_;
            }

            set
            {
                sessionId_ = value;
            }
        }

        /// <summary>
        /// CookieCollectionをセットする
        /// </summary>
        public CookieCollection CookieCollection
        {
            // Returns the caller's collection or, after a request that returned one, the
            // collection from that request.
            get
            {
                return cookieCollection_;
            }

            set
            {
                cookieCollection_ = value;
            }
        }

        /// <summary>
        /// プロキシをセットする
        /// </summary>
        public WebProxy Proxy
        {

            // Write-only; the value, null included, is handed to each request as it is.
            set
            {
                proxy_ = value;
            }
        }
        #endregion

    }
}
