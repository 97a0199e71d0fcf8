/*
 * A modal dialog that asks for proxy server credentials. UserID and Password can be prefilled
 * through their setters, and ProxyServerUrl puts the server name into the title. On OK the textbox
 * contents are copied into the fields those properties return, and DialogResult becomes OK.
 * Cancel, Alt+F4 and the title-bar close button all give No.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace com.pelvitia.mc.s1.cl {
    /// <summary>
    /// [認証画面]
    /// </summary>
    public class S1CLOCProxyAuthCtrl : System.Windows.Forms.Form {

        /// <summary>ウィンドウのタイトル\r\n param-> proxy server.</summary>
        private const string WINDOW_TITLE = "{0} に接続";

        private string className_ = "";
        /// <summary>
        /// Copied from S1CLOCMainCtrl.IsSilentMode once in the constructor, so later changes to
        /// that value are not seen by this form.
        /// </summary>
        protected bool isSilentMode_;
        /// <summary>
        /// Hold the credentials returned by UserID and Password; they change only through those
        /// setters or an OK click, not as the user types.
        /// </summary>
        private string userid_ = "";
        private string passwd_ = "";

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public S1CLOCProxyAuthCtrl() {
            className_ = this.GetType().Name;
            string method = "S1CLOCProxyAuthCtrl";
            S1CLCMLog.trace(className_, method, 0, "ENTER");
            InitializeComponent();
            isSilentMode_ = S1CLOCMainCtrl.IsSilentMode;
            S1CLCMLog.trace(className_, method, 0, "EXIST");
        } // S1CLOCProxyAuthCtrl

        /// <summary>
        /// 「OK」ボタンのクリック時の処理。
        /// </summary>
        private void btnLogin__Click(Object sender, EventArgs e) {
            String method = System.Reflection.MethodBase.GetCurrentMethod().Name;

            S1CLCMLog.trace(className_, method, 0, "ENTER");

            // Disabling both buttons stops a second click while the form closes after DialogResult
            // is set.
            buttonEnable(false);

            // [OK]をクリック結果
            DialogResult = DialogResult.OK;

            // [ログイン]情報
            userid_ = txbUserID_.Text;
            // The text is captured only here, so after Cancel or a window close the properties
            // return what their setters last stored, or empty strings.
            passwd_ = txbPass_.Text;

            S1CLCMLog.trace(className_, method, 0, "EXIT");
        } // btnLogin__Click

        /// <summary>
        /// アカウント
        /// </summary>
        public string UserID {
            get { return userid_; }
            set {
                // Setting writes both the textbox, so the dialog opens prefilled, and the field,
                // so the value is still returned if the user cancels.
                txbUserID_.Text = value;
                userid_ = value;
            }
        } // UserID

        /// <summary>
        /// [パスワード]
        /// </summary>
        public string Password {
            get { return passwd_; }
            set {
                txbPass_.Text = value;
                passwd_ = value;
            }
        }  // Password

        /// <summary>
        /// [キャンセル]ボタンクリック時の処理.
        /// </summary>
        private void btnCancel__Click(Object sender, EventArgs e) {
            String method = System.Reflection.MethodBase.GetCurrentMethod().Name;

            S1CLCMLog.trace(className_, method, 0, "ENTER");

            buttonEnable(false);

            // [キャンセル]をクリック結果
            DialogResult = DialogResult.No;

            S1CLCMLog.trace(className_, method, 0, "EXIT");
        } // btnCancel__Click

        /// <summary>
        /// [ウィンドウのタイトル]
        /// </summary>
        public string ProxyServerUrl {
            // Write-only: a value X makes the title "X に接続"; the designer's placeholder title
            // stays until this is set.
            set {
                // ウィンドウのタイトル設定 
                this.Text = String.Format(WINDOW_TITLE, value);
            }
        } // ProxyServerUrl

        /// <summary>
        /// [ボタンの活性／非活性を決定する]
        /// </summary>
        /// <param name="enabled">enabled</param>
        private void buttonEnable(bool enabled) {
            String method = "buttonEnable";

            S1CLCMLog.trace(className_, method, 0, "ENTER");

            btnLogin_.Enabled = enabled;
            btnCancel_.Enabled = enabled;

            S1CLCMLog.trace(className_, method, 0, "EIXT");

        } // buttonEnable

        /// <summary>
        /// フォームのウィンドウプロシージャ.
        /// ここで、画面のタグ「ｘｘｘ」を押下時のイベントを取得し、終了する。
        /// </summary>
        /// <param name="m">m</param>
        protected override void WndProc(ref Message m) {
            const int WM_SYSCOMMAND = 0x0112;
            const int SC_CLOSE = 0xF060;

            // ALTキー＋F4キーでフォームが終了しなかったのを修正
            // WM_SYSCOMMANDは特定の操作を行った時に送られるＷｉｎｄｏｗｓのメッセージで、
            // SC_CLOSEはＡＬＴキー＋Ｆ４で終了しようとした時に送られるメッセージ
            if (m.Msg == WM_SYSCOMMAND) {
                if (m.WParam.ToInt32() == SC_CLOSE) {
                    this.className_ = this.GetType().Name;
                    S1CLCMLog.trace(this.className_, "WndProc", 0, "Alt+F4 or [X]button pushed.");

                    // Set before base.WndProc closes the form, so a caller sees No, the same
                    // result as the Cancel button.
                    DialogResult = DialogResult.No;

                } //if

            }//if

            //通常の処理（ウィンドウプロシージャの呼び出し*/
            base.WndProc(ref m);

        } // WndProc

        /// <summary>
        /// フォームが破棄されるときに
        /// 使用されているリソースをすべてクリーンアップします
        /// 破棄する場合はtrue、破棄しない場合はfalse
        /// </summary>
        protected override void Dispose(bool disposing) {
            // components is null unless something assigns it; the child controls are disposed by
            // base.Dispose through the form's Controls collection.
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        } // Dispose

        /// <summary>
        /// デザイナサポートに必要なメソッドです。
        /// 変更せず、コードエディタでこれらのコードを変更しないでください。
        /// </summary>
        private void InitializeComponent() {
            this.txbPass_ = new System.Windows.Forms.TextBox();
            this.txbUserID_ = new System.Windows.Forms.TextBox();
            this.btnLogin_ = new System.Windows.Forms.Button();
            this.btnCancel_ = new System.Windows.Forms.Button();
            this.labUserID_ = new System.Windows.Forms.Label();
            this.labPass_ = new System.Windows.Forms.Label();
            this.labMsg_ = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // txbPass_
            // 
            this.txbPass_.Location = new System.Drawing.Point(74, 72);
            this.txbPass_.MaxLength = 32;
            this.txbPass_.Name = "txbPass_";
            this.txbPass_.PasswordChar = '●';
            this.txbPass_.Size = new System.Drawing.Size(211, 19);
            this.txbPass_.TabIndex = 2;
            // 
            // txbUserID_
            // 
            this.txbUserID_.Location = new System.Drawing.Point(74, 39);
            this.txbUserID_.MaxLength = 16;
            this.txbUserID_.Name = "txbUserID_";
            this.txbUserID_.Size = new System.Drawing.Size(211, 19);
            this.txbUserID_.TabIndex = 1;
            // 
            // btnLogin_
            // 
            this.btnLogin_.Location = new System.Drawing.Point(129, 97);
            this.btnLogin_.Name = "btnLogin_";
            this.btnLogin_.Size = new System.Drawing.Size(75, 23);
            this.btnLogin_.TabIndex = 3;
            this.btnLogin_.Text = "OK";
            this.btnLogin_.UseVisualStyleBackColor = true;
            this.btnLogin_.Click += new System.EventHandler(this.btnLogin__Click);
            // 
            // btnCancel_
            // 
            this.btnCancel_.Location = new System.Drawing.Point(210, 97);
            this.btnCancel_.Name = "btnCancel_";
            this.btnCancel_.Size = new System.Drawing.Size(75, 23);
            this.btnCancel_.TabIndex = 4;
            this.btnCancel_.Text = "キャンセル";
            this.btnCancel_.UseVisualStyleBackColor = true;
            this.btnCancel_.Click += new System.EventHandler(this.btnCancel__Click);
            // 
            // labUserID_
            // 
            this.labUserID_.AutoSize = true;
            this.labUserID_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "LoginCtrl_UserID", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labUserID_.Location = new System.Drawing.Point(14, 42);
            this.labUserID_.Name = "labUserID_";
            this.labUserID_.Size = new System.Drawing.Size(49, 12);
            this.labUserID_.TabIndex = 0;
            this.labUserID_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ProxyAuthCtrl_UserID;
            // 
            // labPass_
            // 
            this.labPass_.AutoSize = true;
            this.labPass_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "LoginCtrl_Pass", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labPass_.Location = new System.Drawing.Point(14, 75);
            this.labPass_.Name = "labPass_";
            this.labPass_.Size = new System.Drawing.Size(54, 12);
            this.labPass_.TabIndex = 0;
            this.labPass_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ProxyAuthCtrl_Pass;
            // 
            // labMsg_
            // 
            this.labMsg_.AutoSize = true;
            this.labMsg_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "ProxyAuthCtrl_Msg", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labMsg_.Location = new System.Drawing.Point(12, 9);
            this.labMsg_.Name = "labMsg_";
            this.labMsg_.Size = new System.Drawing.Size(58, 12);
            this.labMsg_.TabIndex = 0;
            this.labMsg_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ProxyAuthCtrl_Msg;
            // 
            // S1CLOCProxyAuthCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(307, 137);
            this.Controls.Add(this.txbPass_);
            this.Controls.Add(this.txbUserID_);
            this.Controls.Add(this.labUserID_);
            this.Controls.Add(this.labPass_);
            this.Controls.Add(this.btnLogin_);
            this.Controls.Add(this.btnCancel_);
            this.Controls.Add(this.labMsg_);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.MaximumSize = new System.Drawing.Size(323, 176);
            this.MinimumSize = new System.Drawing.Size(323, 176);
            this.Name = "S1CLOCProxyAuthCtrl";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "■■■ に接続";
            this.ResumeLayout(false);
            this.PerformLayout();

        } // InitializeComponent

        /// <summary>
        /// 必要なデザイナ変数。
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Created in InitializeComponent, where the user ID box is limited to 16 characters and
        /// the password box to 32 and masked with a bullet character.
        /// </summary>
        private TextBox txbPass_;
        private TextBox txbUserID_;
        private Label labUserID_;
        private Label labPass_;
        private Button btnLogin_;
        private Button btnCancel_;
        private Label labMsg_;
    } // S1CLOCProxyAuthCtrl
} // com.pelvitia.mc.s1.cl
