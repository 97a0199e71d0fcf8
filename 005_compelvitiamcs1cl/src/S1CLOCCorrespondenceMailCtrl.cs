/*
 * Shows a modal form where the user enters an inquiry text and, optionally, a mail title and body,
 * sends them to a service through S1CLOACorrespondenceMailReq, and reports the outcome through
 * DialogResult, ErrorCode and ErrorMessage. The constructor picks which mail controls are shown
 * from a display-condition character. The caller then fills ServletUrl, SessionID,
 * CookieCollection, Proxy and the Default* texts before showing the form. btnOK_Click builds the
 * request from those shared fields and the text boxes, keeps any returned cookies, and classifies
 * the result code by its last character. Silent mode suppresses every message box, and ignore mode
 * accepts warnings when no box is shown.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Net;

namespace com.pelvitia.mc.s1.cl
{
    public partial class S1CLOCCorrespondenceMailCtrl : System.Windows.Forms.Form
    {
        /// <summary>
        /// エラー情報：正常終了
        /// </summary>
        private const String SUCCESS_CODE = "0";
        /// <summary>
        ///メール送信チェックボックスの表示条件：非表示(チェック無/編集不可)
        /// </summary>
        private const char DISPCONDITION_NONE = '0';
        /// <summary>
        /// メール送信チェックボックスの表示条件：表示(チェック有/編集可)
        /// </summary>
        private const char DISPCONDITION_CHECKED = '1';
        /// <summary>
        ///メール送信チェックボックスの表示条件：表示(チェック無/編集可)
        /// </summary>
        private const char DISPCONDITION_UNCHECK = '2';
        /// <summary>
        ///   エラー情報：エラーコードの末尾文字（メール送信コンポーネント）
        /// </summary>
        private const String ERROR_CODE = "E";
        /// <summary>
        /// エラー情報：警告コードの末尾文字（メール送信コンポーネント）
        /// </summary>
        private const String WARN_CODE = "W";
        /// <summary>
        /// エラー情報：エラーコードの末尾文字（S1連携サーバ）
        /// </summary>
        private const String SERVER_ERROR_CODE = "S";
        /// <summary>
        /// 共通メッセージ
        /// </summary>
        private const String MESSAGE = "URL\u3000{0}\n\nコード：{1}\n\n{2}";

        /// <summary>
        ///   エラー情報
        /// </summary>
        private string errorCode_;
        /// <summary>
        ///   エラー情報
        /// </summary>
        protected string errorMessage_;
        /// <summary>
        /// クラス名
        /// </summary>
        private string className_;

        /// <summary>
        /// 照会メールのサービスURL
        /// </summary>
        private string servletUrl_;
        /// <summary>
        /// webのセッションID
        /// </summary>
        private string sessionId_;
        /// <summary>
        /// プロキシサーバ情報
        /// </summary>
        private WebProxy proxy_;
        /// <summary>
        /// クッキー
        /// </summary>
        private CookieCollection cookieCollection_;
        /// <summary>
        /// サイレントモード
        /// </summary>
        protected bool isSilentMode_;
        /// <summary>
        /// 無視モード
        /// </summary>
        protected bool isIgnoreMode_;
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="dispCondition"></param>
        public S1CLOCCorrespondenceMailCtrl(Char dispCondition)
        {

            // className_ is set before anything else because every trace, error log and catch
            // block below uses it.
            this.className_ = this.GetType().Name;
            string methodName = "S1CLOCCorrespondenceMailCtrl";
            S1CLCMLog.trace(this.className_, methodName, 0, "ENTER");

            try
            {
                // Must run before the switch, because it creates the controls the switch hides or
                // shows.
                InitializeComponent();

                // メール送信チェックボックスの制御
                this.chbMailSend_.Checked = false;
                // '0' hides every mail control and leaves the box unchecked, '1' shows them and
                // checks the box, and '2' shows them unchecked. Any other character matches none
                // of the cases, so the designer defaults (all visible) and the unchecked state set
                // above remain, which is the same as '2'.
                switch (dispCondition)
                {
                    case DISPCONDITION_NONE:
                        this.labMailMsg_.Visible = false;
                        this.chbMailSend_.Visible = false;
                        this.pnlMailBody_.Visible = false;
                        this.pnlMailTitleHeader_.Visible = false;
                        this.labMailTitle_.Visible = false;
                        this.txbMailTitle_.Visible = false;
                        this.pnlMailTextHeader_.Visible = false;
                        this.labMailText_.Visible = false;
                        this.txbMailText_.Visible = false;
                        // メール送信チェックボックスを非表示とするが、画面サイズ調整して、ボタン等が見えなくならないようにする
                        this.Size = new System.Drawing.Size(this.Width, 312);
                        break;
                    case DISPCONDITION_CHECKED:
                        // チェック
                        this.chbMailSend_.Checked = true;
                        // 表示
                        this.labMailMsg_.Visible = true;
                        this.chbMailSend_.Visible = true;
                        this.pnlMailBody_.Visible = true;
                        this.pnlMailTitleHeader_.Visible = true;
                        this.labMailTitle_.Visible = true;
                        this.txbMailTitle_.Visible = true;
                        this.pnlMailTextHeader_.Visible = true;
                        this.labMailText_.Visible = true;
                        this.txbMailText_.Visible = true;
                        break;
                    case DISPCONDITION_UNCHECK:
                        // 表示
                        this.labMailMsg_.Visible = true;
                        this.chbMailSend_.Visible = true;
                        this.pnlMailBody_.Visible = true;
                        this.pnlMailTitleHeader_.Visible = true;
                        this.labMailTitle_.Visible = true;
                        this.txbMailTitle_.Visible = true;
                        this.pnlMailTextHeader_.Visible = true;
                        this.labMailText_.Visible = true;
                        this.txbMailText_.Visible = true;
                        break;
                }
                // "0" marks success; the success branch of btnOK_Click never overwrites it, so a
                // caller reading ErrorCode after a plain OK gets this value.
                this.errorCode_ = SUCCESS_CODE;
                //サイレントモード
                this.isSilentMode_ = S1CLOCMainCtrl.IsSilentMode;
                // Both modes are copied once from S1CLOCMainCtrl's static properties, so later
                // changes there do not affect a dialog that is already constructed.
                this.isIgnoreMode_ = S1CLOCMainCtrl.IsIgnoreMode;

                this.DialogResult = DialogResult.No;
            }
            catch (Exception e)
            {
                // Any setup failure is logged under this code and rethrown as S1CLOCException with
                // the message looked up from settings by the same key, so the caller gets no form
                // instance.
                String code = "S1CLM0992E";
                String errMsg = (string)Properties.Settings.Default[code];

                S1CLCMLog.error(this.className_, methodName, 1
                                , code, e.Message);
                throw new S1CLOCException(code, errMsg);
            }
            S1CLCMLog.trace(this.className_, methodName, 0, "EIXT");
        }
        #region イベント
        /// <summary>
        /// 中止ボタン クリック時処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            string methodName = "btnCancel_Click";
            S1CLCMLog.trace(this.className_, methodName, 0, "ENTER");

            try
            {
                // ボタン制御
                this.buttonEnable(false);

                // No matches the value preset in the constructor, so a cancel by the user reads as
                // No, while failures in this handler report Cancel instead.
                this.DialogResult = DialogResult.No;
                Close();

                this.buttonEnable(true);
            }
            catch (S1CLOCException ex)
            {
                // S1CLOCException here comes from buttonEnable and already carries its own code
                // and message, which are logged, shown and stored as they are.
                S1CLCMLog.error(this.className_, methodName, 1, 0L, ex.Message);

                // エラーメッセージ表示（不要な場合、メッセージは非表示とする）
                if (!isSilentMode_)
                {
                    // MESSAGE fills {0} with the URL label (the ServletUrl the caller set, or the
                    // designer placeholder if it was never set), {1} with the code and {2} with
                    // the message.
                    MessageBox.Show(String.Format(MESSAGE, labUrlStr_.Text, ex.Code, ex.Message)
                                , Properties.Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                // キャンセルボタン押下ステータス
                DialogResult = DialogResult.Cancel;

                errorCode_ = ex.Code;

                Close();
                return;
            }
            catch (Exception ex)
            {
                // Any other exception is reported under the generic code S1CLM0992E, with its text
                // taken from settings rather than from the exception.
                string errCode = "S1CLM0992E";
                String errMsg = (string)Properties.Settings.Default[errCode];

                S1CLCMLog.error(this.className_, methodName, 2, errCode, ex.Message);

                // エラーメッセージ表示（不要な場合、メッセージは非表示とする）
                if (!isSilentMode_)
                {
                    MessageBox.Show(String.Format(MESSAGE, labUrlStr_.Text, errCode, errMsg)
                                       , Properties.Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                // キャンセルボタン押下ステータス
                DialogResult = DialogResult.Cancel;

                errorCode_ = errCode;

                Close();
                return;
            }
            S1CLCMLog.trace(this.className_, methodName, 0, "EIXT");
        }

        /// <summary>
        /// 次へボタン クリック時処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnOK_Click(object sender, EventArgs e)
        {
            String methodName = "btnOK_Click";
            S1CLCMLog.trace(this.className_, methodName, 0, "ENTER");

            try
            {
                S1CLOACorrespondenceMailReq correspondenceMailReq = null;
                S1CLOAResponseData AResponse = null;

                // ボタン制御
                this.buttonEnable(false);

                // The buttons are already disabled at this point, so a second click cannot start
                // another request while this one runs.
                correspondenceMailReq = new S1CLOACorrespondenceMailReq();
                // The timeout comes from settings; the URL, proxy, session ID and cookies all come
                // from the properties the caller set, and each is null if the caller never set it.
                correspondenceMailReq.TimeOut = Properties.Settings.Default.WebRequest_TimeOut;
                correspondenceMailReq.ServletURL = servletUrl_;
                correspondenceMailReq.Proxy = proxy_;
                correspondenceMailReq.SessionID = sessionId_;
                correspondenceMailReq.CookieCollection = cookieCollection_;
                //メールデータを取得する
                AResponse = correspondenceMailReq.request(this.txbColmn_.Text,this.chbMailSend_.Checked?1:0, this.txbMailTitle_.Text, this.txbMailText_.Text);

                // The request object may replace its cookie collection. A new one is kept only
                // when it is non-null, so a response without cookies does not discard the existing
                // ones, and callers read the result back through the CookieCollection property.
                if (correspondenceMailReq.CookieCollection != null)
                {
                    cookieCollection_ = correspondenceMailReq.CookieCollection;
                }

                // The result code is classified by its last character and the warning test runs
                // first. For example, a code ending in W is a warning, one ending in E or S is an
                // error, and anything else, such as "0", is success. A null code throws here and
                // ends up in the general catch as S1CLM0015E.
                if (AResponse.kekkaCode.EndsWith(WARN_CODE))
                {
                    // 警告の場合
                    DialogResult result = DialogResult.No;
                    // With ignore mode on and silent mode on, the warning is accepted as Yes. With
                    // silent mode on and ignore mode off, it stays No and is treated as declined.
                    // When a box is shown, the user's answer overrides ignore mode.
                    if (isIgnoreMode_)
                    {
                        result = System.Windows.Forms.DialogResult.Yes;
                    }
                    // サイレントモードの場合、ダイアログを表示しない
                    if (!isSilentMode_)
                    {
                        result = MessageBox.Show(String.Format(MESSAGE, labUrlStr_.Text, AResponse.kekkaCode,
                                                      AResponse.shousaiJouhou["message"])
                                      , Properties.Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
                    }
                    // On a declined warning, the code and message are stored so the caller can
                    // tell it apart from a cancel. On Yes, both fields keep their earlier values.
                    if (result == DialogResult.No)
                    {
                        errorCode_ = AResponse.kekkaCode;
                        errorMessage_ = (string)AResponse.shousaiJouhou["message"];
                        this.Close();
                    }
                    // An accepted warning reports Yes, which lets the caller tell it apart from
                    // the OK of a clean success.
                    this.DialogResult = result;
                    this.buttonEnable(true);
                    return;
                }
                else if (AResponse.kekkaCode.EndsWith(ERROR_CODE) ||
                         AResponse.kekkaCode.EndsWith(SERVER_ERROR_CODE))
                {
                    // エラーの場合
                    // エラーダイアログを表示
                    if (!isSilentMode_)
                    {
                        // エラーメッセージ表示（不要な場合、メッセージは非表示とする）
                        MessageBox.Show(String.Format(MESSAGE, labUrlStr_.Text, AResponse.kekkaCode,
                                                      AResponse.shousaiJouhou["message"])
                                      , Properties.Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    // 読み込み失敗
                    DialogResult = DialogResult.Abort;
                    // Abort is used only for errors reported by the service; local failures in the
                    // catch blocks below report Cancel.
                    errorCode_ = AResponse.kekkaCode;
                    errorMessage_ = (string)AResponse.shousaiJouhou["message"];

                    this.Close();
                    this.buttonEnable(true);
                    return;
                }
                else
                {
                    // On success, only DialogResult changes; ErrorCode stays at the value set in
                    // the constructor, and ErrorMessage is not touched.
                    DialogResult = DialogResult.OK;
                    this.Close();
                    this.buttonEnable(true);
                }
            }
            catch (S1CLOAException)
            {
                // Any S1CLOAException from the request layer maps to the fixed code S1CLM0015E;
                // only the settings text is logged, not the exception's own message.
                S1CLCMLog.error(this.className_, methodName, 1, "S1CLM0015E", (string)Properties.Settings.Default["S1CLM0015E"]);
                // エラーメッセージ表示（不要な場合、メッセージは非表示とする）
                if (!isSilentMode_)
                {
                    MessageBox.Show(String.Format(MESSAGE, this.labUrlStr_.Text, "S1CLM0015E",
                                                  (string)Properties.Settings.Default["S1CLM0015E"])
                                    , Properties.Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                // キャンセルボタン押下ステータス
                DialogResult = DialogResult.Cancel;
                errorCode_ = ("S1CLM0015E");

                Close();
                return;
            }
            catch (S1CLOCException ex)
            {
                // S1CLOCException comes from buttonEnable and keeps its own code; log position 2
                // separates it from the other two catches.
                S1CLCMLog.error(this.className_, methodName, 2, 0L, ex.Message);

                // エラーメッセージ表示（不要な場合、メッセージは非表示とする）
                if (!isSilentMode_)
                {
                    MessageBox.Show(String.Format(MESSAGE, labUrlStr_.Text, ex.Code, ex.Message)
                                    , Properties.Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                // キャンセルボタン押下ステータス
                DialogResult = DialogResult.Cancel;
                errorCode_ = ex.Code;

                Close();
                return;
            }
            catch (Exception ex)
            {
                // Two log lines are written under the same code: the first holds the settings text
                // and the second the actual exception message, which the message box does not
                // show. In all three catches the buttons are left disabled as the form closes.
                S1CLCMLog.error(this.className_, methodName, 3, "S1CLM0015E", (string)Properties.Settings.Default["S1CLM0015E"]);
                S1CLCMLog.error(this.className_, methodName, 3, "S1CLM0015E", ex.Message);

                // エラーメッセージ表示（不要な場合、メッセージは非表示とする）
                if (!isSilentMode_)
                {
                    MessageBox.Show(String.Format(MESSAGE, labUrlStr_.Text, "S1CLM0015E",
                                                 (string)Properties.Settings.Default["S1CLM0015E"])
                                    , Properties.Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                // キャンセルボタン押下ステータス
                DialogResult = DialogResult.Cancel;
                errorCode_ = "S1CLM0015E";

                Close();
                return;
            }
            // The exit trace is reached only on the success branch; the warning and error branches
            // and every catch return before it.
            S1CLCMLog.trace(this.className_, methodName, 0, "EIXT");
        }
        #endregion

        #region メソッド
        /// <summary>
        /// ボタン表示・非表示
        /// </summary>
        /// <param name="enabled"></param>
        private void buttonEnable(bool enabled)
        {
            string methodName = "buttonEnable";
            S1CLCMLog.trace(this.className_, methodName, 0, "ENTER");

            try
            {
                // Both buttons are always toggled together.
                btnCancel.Enabled = enabled;
                btnOK.Enabled = enabled;
            }
            catch (Exception e)
            {
                string code = "S1CLM0992E";
                string errMsg = (string)Properties.Settings.Default[code];
                // A failure here is rethrown as S1CLOCException with code S1CLM0992E; both click
                // handlers catch that type.
                S1CLCMLog.error(this.className_, methodName, 1, code, e.Message);

                throw new S1CLOCException(code, errMsg);
            }
            S1CLCMLog.trace(this.className_, methodName, 0, "EIXT");
        }
        #endregion

        #region 公開プロパティ
        /// <summary>
        /// エラー情報
        /// </summary>
        public string ErrorCode
        {
            get
            {
                // The value is "0" after construction or success, the service's result code after
                // a declined warning or a service error, and a local code such as S1CLM0015E after
                // an exception.
                return this.errorCode_;
            }
        }

        /// <summary>
        /// エラー情報
        /// </summary>
        public string ErrorMessage
        {
            get
            {
                // This is set only on a declined warning or a service error; it is null after a
                // success or a local exception unless an earlier call set it.
                return this.errorMessage_;
            }
        }

        /// <summary>
        /// 照会メールのサービスURL
        /// </summary>
        public string ServletUrl
        {
            set
            {
                // The label update matters because labUrlStr_.Text is the {0} value in every
                // message box this form shows.
                servletUrl_ = value;
                labUrlStr_.Text = servletUrl_;
            }
        }

        /// <summary>
        /// セッションID
        /// </summary>
        public string SessionID
        {
            // The session ID is passed to the request unchanged.
            get { return sessionId_; }
            set { sessionId_ = value; }
        }

        /// <summary>
        /// クッキー
        /// </summary>
        public CookieCollection CookieCollection
        {
            set
            {
                // The collection works in both directions: the caller supplies cookies, and after
                // btnOK_Click it holds whatever cookie collection the request returned, if that
                // was non-null.
                cookieCollection_ = value;
            }
            get
            {
                return cookieCollection_;
            }
        }

        /// <summary>
        /// プロキシーサーバー
        /// </summary>
        public WebProxy Proxy
        {
            set
            {
                // The proxy is write-only and passed to the request as given, including null.
                proxy_ = value;
            }
        }
        #endregion

        #region 公開フィールド
        /// <summary>
        /// 照会文
        /// </summary>
        public string DefaultColmn
        {
            set
            {
                // Assigning text raises TextChanged, so this also enables or disables the Next
                // button.
                txbColmn_.Text = value;
            }
        }
        /// <summary>
        /// メール送信メール題名
        /// </summary>
        public string DefaultMailTitle
        {
            set
            {
                // The designer's MaxLength of 256 limits typing only; text assigned here is sent
                // at full length.
                this.txbMailTitle_.Text = value;
            }
        }

        /// <summary>
        /// メール送信メール本文
        /// </summary>
        public string DefaultMailText
        {
            set
            {
                // As with the title, MaxLength 1024 does not truncate text assigned through this
                // setter.
                this.txbMailText_.Text = value;
            }
        }
        #endregion

        /// <summary>
        /// 照会文が空の場合
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void txbColmn_TextChanged(object sender, EventArgs e)
        {
            string methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
            S1CLCMLog.trace(this.className_, methodName, 0, "ENTER");
            try
            {
                // Only the length is tested, so an inquiry of spaces alone, for example " " with
                // length 1, still enables Next.
                if (this.txbColmn_.Text.Length == 0)
                {
                    this.btnOK.Enabled = false;
                }
                else
                {
                    this.btnOK.Enabled = true;
                }
            }
            finally
            {
                S1CLCMLog.trace(this.className_, methodName, 0, "EXIT");
            }
        }
        /// <summary>
        /// ウィンドウが初めて表示される直前に発生
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void S1CLOCCorrespondenceMailCtrl_Shown(object sender, EventArgs e)
        {
            string methodName = System.Reflection.MethodBase.GetCurrentMethod().Name;
            S1CLCMLog.trace(this.className_, methodName, 0, "ENTER");
            try
            {
                // This handler only disables Next for an empty inquiry; it never enables the
                // button.
                if (this.txbColmn_.Text.Length == 0)
                {
                    this.btnOK.Enabled = false;
                }
            }
            finally
            {
                S1CLCMLog.trace(this.className_, methodName, 0, "EXIT");
            }
        }


    }
}
