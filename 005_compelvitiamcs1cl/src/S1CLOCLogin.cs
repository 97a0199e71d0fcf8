/*
 * Base login form that sends a login request through the overridable request method and turns the
 * server's result code into a DialogResult, an error code and a cancel reason. login drives the
 * form itself by setting DialogResult and closing it. loginWithoutDialog instead returns the
 * DialogResult, and in silent or ignore mode it decides warnings by itself. Both loop while the
 * server answers with a warning that is accepted, carrying the session ID and cookies from each
 * pass into the next request. Silent and ignore modes are read once from S1CLOCMainCtrl when the
 * form is created, and buttonEnable, request and setConnctFromDialog are empty or return null in
 * this class.
 */
using System.Net;
using System.CodeDom;
using System.Security.Cryptography;
using System.Drawing;
using System.Windows.Forms;
using System;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// ログイン制御クラス
    /// </summary>
    public class S1CLOCLogin : Form
    {
        //--- 定数宣言 ------------------------------------------------------///
        /// <remarks>正常時のエラーコード</remarks>
        protected string errorCode_;
        /// <remarks>正常時のエラーメッセージ</remarks>
        protected string errorMessage_;
        /// <summary>
        /// Result codes are classified by their last character: W means a warning, E or S a
        /// failure, and any other code, including SUCCESS_CODE, counts as success.
        /// </summary>
        private const string SUCCESS_CODE = "0";
        private const string ERROR_CODE = "E";
        private const string WARN_CODE = "W";
        private const string SERVER_ERROR_CODE = "S";
        /// <summary>
        /// Message box text, with {0} the servlet URL, {1} the result code and {2} the message,
        /// each in its own paragraph.
        /// </summary>
        private const string MESSAGE = "URL　{0}\n\nコード：{1}\n\n{2}";

        //--- フィールド  ------------------------------------------------------///
        private string className_;     //クラス名保持情報
        /// <remarks>サーブレットURL情報</remarks>
        protected string servletUrl_;
        private string sessionId_;      //セッションID情報
        private System.Net.WebProxy proxy_ = null;
        private System.Net.CookieCollection cookieCollection_ = null; //クッキー情報
        protected bool isConnectedFromDialog_ = false;//ダイアログボックスからの接続要求フラグ true:接続  false:未接続
        protected string sendUserIdFromDialog_;//ダイアログボックスから入力されたユーザID情報
        protected string sendPasswordFromDialog_;  //ダイアログボックスから入力されたパスワード情報
        /// <summary>
        /// Starts as NONE and records why the form ended without a login: CANCEL from cancel,
        /// WARNING_NO when a warning is declined, and SYSTEM_CANCEL when silent loginWithoutDialog
        /// gives up.
        /// </summary>
        private enumCANCELOPERATION cancelOperation_ = enumCANCELOPERATION.NONE;    //取消時の操作
        /// <remarks>サイレントモード</remarks>
        protected bool isSilentMode_ = false;
        /// <remarks>エラー無視モード</remarks>
        protected bool isIgnoreMode_ = false;
        /// <summary>
        /// Set to "1" once a warning is accepted, before the login loop sends its next request;
        /// nothing in this class clears it.
        /// </summary>
        protected string forcedLogin_ = "";

        //--- プロパティ  ------------------------------------------------------
        /// <summary>
        /// ErrorCode属性を取得します。
        /// </summary>
        public string ErrorCode
        {
            get { return errorCode_; }
        }

        /// <summary>
        /// ErrorMessage属性を取得します。
        /// </summary>
        public string ErrorMessage
        {
            get { return errorMessage_; }
        }


        /// <summary>セッションID情報のアクセッサ</summary>
        public string SessionID
        {
            get { return sessionId_; }
            set { sessionId_ = value; }
        }

        /// <summary>クッキー情報のアクセッサ</summary>
        public System.Net.CookieCollection CookieCollection
        {
            get { return cookieCollection_; }
            set { cookieCollection_ = value; }
        }

        /// <summary>プロキシ情報のアクセッサ</summary>
        public WebProxy Proxy
        { 
            // Write-only; the value is passed to every request built by the two login loops.
            set { proxy_ = value; }
        }

        /// <summary>非ダイアログボックスからの接続要求フラグ</summary>
        public bool IsConnectedFromDialog
        {
            get { return isConnectedFromDialog_; }
        }
        /// <summary>ダイアログボックスから入力されたユーザID情報</summary>
        public string SendUserIdFromDialog
        {
            get { return sendUserIdFromDialog_; }
        }
        /// <summary>ダイアログボックスから入力されたパスワード情報</summary>
        public string SendPasswordFromDialog
        {
            get { return sendPasswordFromDialog_; }
        }
        /// <summary>取消時の操作</summary>
        public enumCANCELOPERATION CancelOperation
        {
            get { return cancelOperation_; }
        }
        /// <summary>取消時の操作</summary>
        public enum enumCANCELOPERATION { NONE, CANCEL, WARNING_NO, SYSTEM_CANCEL };//変更時には加工箇所あり

        //--- コンストラクタ ------------------------------------------------------
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public S1CLOCLogin()
        {
            className_ = GetType().Name;
            string METHOD_NAME = "S1CLOCLogin";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");

            try
            {
                // The modes are copied once here, so later changes in S1CLOCMainCtrl do not affect
                // an existing form; any failure while reading them becomes S1CLM0992E.
                isSilentMode_ = S1CLOCMainCtrl.IsSilentMode;
                isIgnoreMode_ = S1CLOCMainCtrl.IsIgnoreMode;
            }
            catch (Exception e)
            {
                string errCode = "S1CLM0992E";
                string errorMessage = (string)Properties.Settings.Default[errCode];
                S1CLCMLog.error(className_, METHOD_NAME, 1, errCode, e.Message);
                throw new S1CLOCException(errCode, errorMessage);
            }

            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EIXT");
        }
        //--- virtualメソッド --------------------------------------------
        /// <summary>ボタンの表示/非表示制御</summary>
        protected virtual void buttonEnable(bool enabled)
        {
        }

        /// <summary>認証情報送信</summary>
        protected virtual S1CLOAResponseData request(S1CLOALoginReq login)
        {
            // The base returns null, and reading kekkaCode on that result in login or
            // loginWithoutDialog throws, which ends in the generic S1CLM0015E handler.
            return null;
        }

        /// <summary>
        /// Hook called after every request in both login paths; it is empty in this class.
        /// </summary>
        protected virtual void setConnctFromDialog()
        { }

        //--- privateメソッド --------------------------------------------
        /// <summary>取消処理メソッド</summary>
        protected void cancel()
        {
            className_ = GetType().Name;
            string METHOD_NAME = "cancel";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");

            try
            {
                // Buttons are disabled while closing and enabled again afterwards. DialogResult No
                // is set before Close so a caller of ShowDialog receives No, and cancelOperation_
                // records that the user cancelled.
                this.buttonEnable(false);
                this.DialogResult = DialogResult.No;
                cancelOperation_ = enumCANCELOPERATION.CANCEL;
                this.Close();
                this.buttonEnable(true);
            }
            catch (S1CLOCException ex)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 2, 0, ex.Message);
                if (!isSilentMode_)
                {
                    System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, ex.Code, ex.Message),
                        Properties.Settings.Default.ErrorCtrl_Msg, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
                // If any step throws, the form is still closed, but with Cancel, and errorCode_
                // holds the code (S1CLM0992E for exceptions other than S1CLOCException), so a
                // caller can tell this apart from a plain cancel (No).
                this.DialogResult = DialogResult.Cancel;
                errorCode_ = ex.Code.ToString();
                this.Close();
                return;
            }
            catch (Exception ex)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 2, "S1CLM0992E", Properties.Settings.Default.S1CLM0992E);
                S1CLCMLog.error(className_, METHOD_NAME, 2, "S1CLM0992E", ex.ToString());
                if (!isSilentMode_)
                {
                    System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, "S1CLM0992E", Properties.Settings.Default.S1CLM0992E),
                        Properties.Settings.Default.ErrorCtrl_Msg, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
                this.DialogResult = DialogResult.Cancel;
                errorCode_ = "S1CLM0992E";
                this.Close();
                return;
            }

            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EIXT");
        }

        /// <summary>
        /// ログイン処理
        /// サーバからの応答を格納したResponseを生成して返却する
        /// </summary>
        protected void login()
        {
            className_ = GetType().Name;
            string METHOD_NAME = "login";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");

            try
            {
                S1CLOALoginReq login = null;
                S1CLOAResponseData response = null;
                // Buttons stay disabled for the whole exchange; every exit below except the
                // exception handlers enables them again.
                this.buttonEnable(false);

                int cnt = 0;
                // The loop ends only by break on a code that is not a warning, or by return.
                while (true)
                {
                    // 認証情報をセットアップ
                    login = new S1CLOALoginReq();
                    // A fresh request object is built on each pass, so the SessionID and
                    // CookieCollection read back from it after the call reflect only that pass.
                    login.TimeOut = Properties.Settings.Default.WebRequest_TimeOut;
                    login.ServletURL = servletUrl_;
                    login.Proxy = this.proxy_;

                    login.SessionID = sessionId_;
                    login.CookieCollection = cookieCollection_;

                    cnt++;

                    // ログイン要求送信&応答取得
                    response = request(login);
                    this.setConnctFromDialog();

                    // 応答結果に設定されているセッションIDの確認
                    if (!string.IsNullOrEmpty(login.SessionID) && !login.SessionID.Equals(sessionId_))
                    {
                        // Replaced only when the request left a non-empty value that differs from
                        // the current one; an empty value keeps the current ID.
                        sessionId_ = login.SessionID;
                    }

                    // 更新されたクリッキー情報を設定する(応答時に更新された値を再設定するなど) 
                    if (login.CookieCollection != null)
                    {
                        // Any non-null collection replaces the stored one, so the next pass and
                        // later readers of CookieCollection use it.
                        cookieCollection_ = login.CookieCollection;
                    }

                    // ユーザＩＤが使われている場合は警告
                    if (response.kekkaCode.Equals("S1MNM0030E") || response.kekkaCode.Equals("S1KNM0003E"))
                    {
                        // These two codes end in E, so they must be caught here before the failure
                        // check further down. The message is shown even in silent mode, and the
                        // form stays open with its buttons enabled so the user can try again.
                        S1CLCMLog.warn(className_, METHOD_NAME, 1, response.kekkaCode,
                            (string)response.shousaiJouhou["message"]);
                        System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, response.kekkaCode, response.shousaiJouhou["message"]),
                            Properties.Settings.Default.ErrorCtrl_Msg, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                        buttonEnable(true);
                        return;
                    }
                    // 警告時、ユーザの許可を得るまで強制ログインする
                    else if (response.kekkaCode.EndsWith(WARN_CODE))
                    {
                        // Each accepted warning sets forcedLogin_ and repeats the loop with a new
                        // request; declining closes the form with No and WARNING_NO and keeps the
                        // server's code and message.
                        S1CLCMLog.warn(className_, METHOD_NAME, 2, response.kekkaCode,
                                    (string)response.shousaiJouhou["message"]);
                        if (System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, response.kekkaCode, response.shousaiJouhou["message"]),
                                Properties.Settings.Default.ErrorCtrl_Msg, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning) == DialogResult.Yes)
                        {
                            this.forcedLogin_ = "1";
                        }
                        else
                        {
                            this.DialogResult = DialogResult.No;
                            errorCode_ = response.kekkaCode;
                            errorMessage_ = (string)response.shousaiJouhou["message"];
                            this.Close();
                            cancelOperation_ = enumCANCELOPERATION.WARNING_NO;
                            buttonEnable(true);
                            return;
                        }
                    }
                    else
                    {
                        // Any code that is neither one of the two user ID codes nor a warning
                        // leaves the loop and is classified below.
                        break;
                    }
                }

                // 認証失敗時はメッセージ表示
                if (response.kekkaCode.EndsWith(ERROR_CODE) || response.kekkaCode.EndsWith(SERVER_ERROR_CODE))
                {
                    // Failure: a code ending in E or S closes the form with Abort, which differs
                    // from the Cancel used for exceptions and the No used for user choices.
                    S1CLCMLog.error(className_, METHOD_NAME, 3, response.kekkaCode,
                        (string)response.shousaiJouhou["message"]);

                    if (!isSilentMode_)
                    {
                        System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, response.kekkaCode, response.shousaiJouhou["message"]),
                            Properties.Settings.Default.ErrorCtrl_Msg, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    }
                    this.DialogResult = DialogResult.Abort;
                    errorCode_ = response.kekkaCode;
                    errorMessage_ = (string)response.shousaiJouhou["message"];
                    this.Close();
                    buttonEnable(true);
                    return;
                }
                else
                {
                    // Every remaining code counts as a successful login.
                    this.DialogResult = DialogResult.OK;
                    this.Close();
                }
                buttonEnable(true);
            }
            catch (S1CLOAException ex)
            {
                // Exception handlers do not enable the buttons again and close the form with
                // Cancel. S1CLOAException is shown as S1CLM0015E, while S1CLOCException is shown
                // with its own code and message.
                S1CLCMLog.error(className_, METHOD_NAME, 4, ex.Code.ToString(), ex.Message);

                if (!isSilentMode_)
                {
                    System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, "S1CLM0015E", Properties.Settings.Default.S1CLM0015E),
                        Properties.Settings.Default.ErrorCtrl_Msg, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
                this.DialogResult = DialogResult.Cancel;
                errorCode_ = "S1CLM0015E";
                this.Close();
                return;
            }
            catch (S1CLOCException ex)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 5, ex.Code, ex.Message);
                if (!isSilentMode_)
                {
                    System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, ex.Code, ex.Message),
                        Properties.Settings.Default.ErrorCtrl_Msg, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
                this.DialogResult = DialogResult.Cancel;
                errorCode_ = ex.Code.ToString();
                this.Close();
                return;
            }
            catch (Exception ex)
            {
                // Any other exception is logged twice, once with the configured message and once
                // with the full exception text.
                S1CLCMLog.error(className_, METHOD_NAME, 6, "S1CLM0015E", (string)Properties.Settings.Default["S1CLM0015E"]);
                S1CLCMLog.error(className_, METHOD_NAME, 6, "S1CLM0015E", ex.ToString());

                if (!isSilentMode_)
                {
                    System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, "S1CLM0015E", (string)Properties.Settings.Default["S1CLM0015E"]),
                        Properties.Settings.Default.ErrorCtrl_Msg, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
                this.DialogResult = DialogResult.Cancel;
                errorCode_ = "S1CLM0015E";
                this.Close();
                return;
            }

            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EIXT");
        }

        /// <summary>
        /// Runs the same exchange as login without closing a form and returns the outcome: OK on
        /// success, Abort on a failure code, Cancel on an exception, No when a warning or a user ID
        /// in use ends the attempt, and Retry when a user ID in use was shown to the user. In
        /// silent mode no message box is shown on any path.
        /// </summary>
        public DialogResult loginWithoutDialog()
        {
            className_ = GetType().Name;
            string METHOD_NAME = "loginWithoutDialog";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");

            try
            {
                S1CLOALoginReq login = null;
                S1CLOAResponseData response = null;
                int cnt = 0;
                while (true)
                {
                    // 認証情報をセットアップ
                    login = new S1CLOALoginReq();
                    login.TimeOut = Properties.Settings.Default.WebRequest_TimeOut;
                    login.ServletURL = servletUrl_;
                    login.Proxy = this.proxy_;

                    login.SessionID = sessionId_;
                    login.CookieCollection = cookieCollection_;

                    // cnt counts the requests sent in this call and limits how many warnings
                    // silent mode will accept.
                    cnt++;

                    // ログイン要求送信&応答取得
                    response = request(login);

                    // 更新されたクリッキー情報を設定する(応答時に更新された値を再設定するなど) 
                    if (login.CookieCollection != null)
                    {
                        cookieCollection_ = login.CookieCollection;
                    }

                    this.setConnctFromDialog();

                    // 応答結果に設定されているセッションIDの確認
                    if (!string.IsNullOrEmpty(login.SessionID) && !login.SessionID.Equals(sessionId_))
                    {
                        sessionId_ = login.SessionID;
                    }

                    // 更新されたクリッキー情報を設定する(応答時に更新された値を再設定するなど) 
                    if (login.CookieCollection != null)
                    {
                        cookieCollection_ = login.CookieCollection;
                    }
                    // ユーザＩＤが使われている場合は警告
                    if (response.kekkaCode.Equals("S1MNM0030E") || response.kekkaCode.Equals("S1KNM0003E"))
                    {
                        // Silent mode cannot ask the user, so the attempt ends with No and
                        // SYSTEM_CANCEL; otherwise the message is shown and Retry is returned.
                        S1CLCMLog.warn(className_, METHOD_NAME, 1, response.kekkaCode,
                            (string)response.shousaiJouhou["message"]);

                        if (isSilentMode_)
                        {
                            errorCode_ = response.kekkaCode;
                            errorMessage_ = (string)response.shousaiJouhou["message"];

                            this.cancelOperation_ = enumCANCELOPERATION.SYSTEM_CANCEL;
                            return DialogResult.No;
                        }
                        else
                        {
                            System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, response.kekkaCode, response.shousaiJouhou["message"]),
                                Properties.Settings.Default.ErrorCtrl_Msg, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                        }
                        return DialogResult.Retry;
                    }
                    // 警告時、ユーザの許可を得るまで強制ログインする
                    else if (response.kekkaCode.EndsWith(WARN_CODE))
                    {
                        S1CLCMLog.warn(className_, METHOD_NAME, 2, response.kekkaCode,
                                    (string)response.shousaiJouhou["message"]);

                        // The answer starts as No and becomes Yes in ignore mode; outside silent
                        // mode it is replaced by the user's choice, so ignore mode only has an
                        // effect when silent.
                        DialogResult result = DialogResult.No;

                        // エラー無視モード時は強制ログインを許可する
                        if (this.isIgnoreMode_)
                        {
                            result = DialogResult.Yes;
                        }

                        // Worked case with both silent and ignore mode: passes 1 and 2 accept the
                        // warning and loop, and on pass 3 cnt is 3, so the call returns No with
                        // S1CLM0036E. In silent mode without ignore mode, pass 1 declines and
                        // returns No with WARNING_NO.
                        if (isSilentMode_ && cnt > 2)
                        {
                            errorCode_ = "S1CLM0036E";
                            errorMessage_ = (string)response.shousaiJouhou["message"];

                            this.cancelOperation_ = enumCANCELOPERATION.SYSTEM_CANCEL;
                            return DialogResult.No;
                        }
                        else if (!isSilentMode_)
                        {

                            result = System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, response.kekkaCode, response.shousaiJouhou["message"]),
                                Properties.Settings.Default.ErrorCtrl_Msg, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning);

                        }
                        // Accepting sets forcedLogin_ and loops for another request; declining
                        // keeps the server's code and message and returns No.
                        if (result == DialogResult.Yes)
                        {
                            this.forcedLogin_ = "1";
                        }
                        else
                        {
                            errorCode_ = response.kekkaCode;
                            errorMessage_ = (string)response.shousaiJouhou["message"];

                            this.cancelOperation_ = enumCANCELOPERATION.WARNING_NO;
                            return DialogResult.No;
                        }
                    }
                    else
                    {
                        break;
                    }
                }

            // 認証失敗時はメッセージ表示
                if (response.kekkaCode.EndsWith(ERROR_CODE) || response.kekkaCode.EndsWith(SERVER_ERROR_CODE))
                {
                    // Unlike login, a failure here only records the code and message and returns
                    // Abort; no form is closed.
                    S1CLCMLog.error(className_, METHOD_NAME, 3, response.kekkaCode,
                        (string)response.shousaiJouhou["message"]);

                    if (!isSilentMode_)
                    {
                        System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, response.kekkaCode, response.shousaiJouhou["message"]),
                            Properties.Settings.Default.ErrorCtrl_Msg, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    }
                    errorCode_ = response.kekkaCode;
                    errorMessage_ = (string)response.shousaiJouhou["message"];
                    return DialogResult.Abort;
                }
            }
            catch (S1CLOAException ex)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 4, ex.Code.ToString(), ex.Message);

                if (!isSilentMode_)
                {
                    System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, "S1CLM0015E", Properties.Settings.Default.S1CLM0015E),
                        Properties.Settings.Default.ErrorCtrl_Msg, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
                // Exceptions leave errorMessage_ as it was and return Cancel; S1CLOAException is
                // reported as S1CLM0015E and S1CLOCException with its own code.
                errorCode_ = "S1CLM0015E";
                return DialogResult.Cancel;
            }
            catch (S1CLOCException ex)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 5, ex.Code, ex.Message);
                if (!isSilentMode_)
                {
                    System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, ex.Code, ex.Message),
                        Properties.Settings.Default.ErrorCtrl_Msg, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
                errorCode_ = ex.Code;
                return DialogResult.Cancel;
            }
            catch (Exception ex)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 6, "S1CLM0015E", (string)Properties.Settings.Default["S1CLM0015E"]);
                S1CLCMLog.error(className_, METHOD_NAME, 6, "S1CLM0015E", ex.ToString());

                if (!isSilentMode_)
                {
                    System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, "S1CLM0015E", (string)Properties.Settings.Default["S1CLM0015E"]),
                        Properties.Settings.Default.ErrorCtrl_Msg, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
                errorCode_ = "S1CLM0015E";
                return DialogResult.Cancel;
            }

            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EXIT");
            // Reached only after the loop breaks on a code that is not a failure.
            return DialogResult.OK;
        }

        /// <summary>
        /// WndProcメソッドのオーバーライド
        /// </summary>
        /// <param name="m"></param>
        protected override void WndProc(ref Message m)
        {
            // 0x112 is WM_SYSCOMMAND and 0xF060 is SC_CLOSE, the command sent for Alt+F4 or the
            // title bar close button. The form records No before the base handler closes it, so
            // closing this way yields No, as cancel does, but leaves cancelOperation_ unchanged.
            if (m.Msg == 0x112)
            {
                if (m.WParam.ToInt32() == 0xF060)
                {
                    className_ = GetType().Name;
                    string METHOD_NAME = "WndProc";
                    S1CLCMLog.trace(className_, METHOD_NAME, 0, "Alt+F4 or [X]button pushed.");
                    this.DialogResult = DialogResult.No;
                }
            }
            // Every message, including the close command, still goes to the base handler.
            base.WndProc(ref m);
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.ClientSize = new System.Drawing.Size(284, 261);
            this.Name = "S1CLOCLogin";
            this.ResumeLayout(false);

        }

    }
}
