/*
 * Login dialog that takes an inquiry number. It builds its controls and sends both buttons to the
 * inherited cancel() and login() routines. It also supplies the pieces this class overrides:
 * enabling both buttons together, and sending the login request with the typed number and the
 * inherited forcedLogin_ flag. Setting ServletUrl stores the address in the inherited servletUrl_
 * field and shows it on the form.
 */
using System;
using System.Timers;
using System.Windows.Forms;
using com.pelvitia.mc.s1.cl.Properties;

namespace com.pelvitia.mc.s1.cl
{
    public partial class S1CLOCInquiryCtrl : S1CLOCLogin
    {
        #region 変数の宣言

        // 対象のメッセージ
        private const string MESSAGE = "URL　{0}\n\nコード：{1}\n\n{2}";

        // クラス名
        private string className_;

        #endregion

        #region コンストラクタ

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public S1CLOCInquiryCtrl()
        {
            // クラス名
            className_ = this.GetType().Name;

            // メソッド名
            string methodName_ = nameof(S1CLOCInquiryCtrl);

            // ログ出力
            S1CLCMLog.trace(className_, methodName_, 0, "ENTER");

            // Only control setup runs here; any exception is logged and rethrown as
            // S1CLOCException S1CLM0992E.
            try
            {
                // InitializeComponent
                InitializeComponent();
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

        #region メソッド

        // キャンセルボタンの押下処理実行
        private void btnCancel__Click(object sender, EventArgs e)
        {
            // All cancel handling is in the inherited cancel().
            cancel();
        }

        // ログインボタンの押下処理実行
        private void btnLogin__Click(object sender, EventArgs e)
        {
            // Login handling is in the inherited login(); this class adds the request and
            // buttonEnable overrides.
            login();
        }

        /// <summary>
        /// ボタンの活性・非活性の設定
        /// </summary>
        /// <param name="enabled"></param>
        protected override void buttonEnable(bool enabled)
        {
            // メソッド名
            string methodName_ = nameof(buttonEnable);

            // ログ出力
            S1CLCMLog.trace(className_, methodName_, 0, "ENTER");

            // Toggles both buttons together; a failure goes up to the caller as S1CLOCException
            // S1CLM0992E.
            try
            {
                // ボタンの活性・非活性の設定
                btnCancel_.Enabled = enabled;
                btnLogin_.Enabled = enabled;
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
        /// ログインリクエストを実行
        /// </summary>
        /// <param name="login">ログイン実行オブジェクト</param>
        /// <returns>レスポンスデータオブジェクト</returns>
        protected override S1CLOAResponseData request(S1CLOALoginReq login)
        {
             // Sends the inquiry number exactly as typed, untrimmed, with the inherited
             // forcedLogin_ flag. The response is returned without being examined.
             return login.request(txbInquiryNum_.Text, forcedLogin_);
        }

        /// <summary>
        /// サーブレットのURLをセットする
        /// </summary>
        public string ServletUrl
        {
            // Write-only; stores the URL in the inherited servletUrl_ field and shows it in the
            // URL label at the top.
            set
            {
                // サーブレットにURLをセットする
                servletUrl_ = value;

                // ラベルにURLをセットする
                this.labUrlStr_.Text = servletUrl_;
            }
        }
        #endregion
    }
}
