/*
 * A fixed-size login dialog built on S1CLOCLogin that shows the server URL and collects a user ID
 * and password for the base class's login flow. The Cancel and Login buttons call the base class's
 * cancel() and login(). This class overrides buttonEnable, request and setConnctFromDialog to
 * supply its own buttons and text boxes. The fields servletUrl_, forcedLogin_ and the
 * dialog-credential fields come from the base class. Because the property setters write straight
 * into controls, they work only after the constructor's InitializeComponent call has succeeded.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using com.pelvitia.mc.s1.cl;

namespace com.pelvitia.mc.s1.cl
{
    public class S1CLOCLoginCtrl : S1CLOCLogin
    {
        /// <summary>
        /// Composite format with three slots (URL, code, then free text), separated by blank lines;
        /// the gap after URL is a full-width space.
        /// </summary>
        private const string MESSAGE = "URL　{0}" + "\n\nコード：{1}" + "\n\n{2}";
        private string className_;
   
        /// <summary>
        /// デザイナとコンポーネントを管理する、IContainerが格納されています。 
        /// </summary>
        private System.ComponentModel.IContainer components = null;
 
        /// <summary>
        /// windowsフォームコントロールの宣言
        /// </summary>
        private System.Windows.Forms.Label labUrl_;
        private System.Windows.Forms.Label labUrlStr_;
        private System.Windows.Forms.Label labMsg_;
        private System.Windows.Forms.Label labUserID_;
        private System.Windows.Forms.TextBox txbUserID_;
        private System.Windows.Forms.TextBox txbPass_;
        private System.Windows.Forms.Button btnCancel_;
        private System.Windows.Forms.Button btnLogin_;
        private System.Windows.Forms.Label labPass_;
  
        // ＋----------------------------------------------------------------------------
        // ｜　概　 要：コンストラクタ
        // ＋----------------------------------------------------------------------------
        public S1CLOCLoginCtrl()
        {
            // Uses the runtime type name, so a subclass logs under its own name; it is set before
            // the first trace call that needs it.
            this.className_ = this.GetType().Name;
            string methodName = "S1CLOCLoginCtrl";
            S1CLCMLog.trace(this.className_, methodName, 0, "ENTER");
            try
            {
                this.InitializeComponent();
            }
            catch (Exception e)
            {
                // If building the controls fails, the exception's message is logged under this
                // message ID, and the caller gets an S1CLOCException carrying the settings text
                // for the ID instead of the original exception.
                string messageId = "S1CLM0992E";
                string resultMessage = (string)Properties.Settings.Default[messageId];

                S1CLCMLog.error(className_, methodName,
                    1,
                    messageId, e.Message);
                throw new S1CLOCException(messageId, resultMessage);
            }
            S1CLCMLog.trace(this.className_, methodName, 0, "EIXT");
        }
             
        /// <summary>
        /// Write-only: keeps the URL in the base field and shows it in the label beside "URL".
        /// </summary>
        public string ServletUrl
        {
            set
            {
                this.servletUrl_ = value;
                this.labUrlStr_.Text = this.servletUrl_;
            }
        }
        
        public string UserID
        {
            get
            {
                return this.txbUserID_.Text;
            }
            set
            {
                this.txbUserID_.Text = value;
            }
        }
 
        public string Password
        {
            get
            {
                return this.txbPass_.Text;
            }
            set
            {
                this.txbPass_.Text = value;
            }
        }

        /// <summary>
        /// Write-only switch that can only lock the ID box, never unlock it. It matches "TRUE"
        /// case-sensitively and does nothing while the box is empty, so set UserID first. Example:
        /// UserID "abc" plus "TRUE" makes the box read-only, grey and skipped by Tab; "true" or an
        /// empty ID leaves it editable.
        /// </summary>
        public string DisableUidEdit
        {
            set
            {
                bool lockUserId = false;
                if (this.txbUserID_.Text.Equals(String.Empty))
                {
                    lockUserId = false;
                }
                else if (value.Equals("TRUE"))
                {
                    lockUserId = true;
                }
                else
                {
                    lockUserId = false;
                }
                if (lockUserId)
                {
                    //ログインユーザーID変更不可の場合
                    this.txbUserID_.ReadOnly = true;
                    this.txbUserID_.BackColor = Color.LightGray;
                    this.txbUserID_.TabStop = false;
                }
            }
        }
            
        private void btnCancel__Click(object sender, EventArgs e)
        {
            this.cancel();
        }
        
        private void btnLogin__Click(object sender, EventArgs e)
        {
            this.login();
        }

        /// <summary>
        /// Enables or disables both buttons together; a failure is logged and rethrown like in the
        /// constructor.
        /// </summary>
        protected override void buttonEnable(bool enabled)
        {
            string methodName = "buttonEnable";
            S1CLCMLog.trace(this.className_, methodName, 0, "ENTER");
            try
            {
                this.btnCancel_.Enabled = enabled;
                this.btnLogin_.Enabled = enabled;
            }
            catch (Exception e)
            {
                string messageId = "S1CLM0992E";
                string resultMessage = (string)Properties.Settings.Default[messageId];

                S1CLCMLog.error(className_, methodName,
                    1,
                    messageId, e.Message);
                throw new S1CLOCException(messageId, resultMessage);
            }
            S1CLCMLog.trace(this.className_, methodName, 0, "EIXT");
        }

    /// <summary>
        /// ログインリクエストを送信します
        /// </summary>
        /// <param name="login">ログインリクエスト</param>
        protected override S1CLOAResponseData request(S1CLOALoginReq login)
        {
            // The text boxes are read at call time, so edits made up to this point are sent,
            // together with the base class's forcedLogin_ flag.
            return login.request(
                this.txbUserID_.Text,
                this.txbPass_.Text,
                this.forcedLogin_);
        }

        protected override void setConnctFromDialog()
        {
            // Marks the connection as made from this dialog and copies the entered ID and password
            // into base-class fields.
            this.isConnectedFromDialog_ = true;
            this.sendUserIdFromDialog_ = this.txbUserID_.Text;
            this.sendPasswordFromDialog_ = this.txbPass_.Text;
        }




        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // InitializeComponent never assigns components, so it stays null here and only the
            // base disposal runs.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
     
        /// <summary>
        /// デザイナ サポートに必要なメソッドです。
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.labUrl_ = new System.Windows.Forms.Label();
            this.labUrlStr_ = new System.Windows.Forms.Label();
            this.txbUserID_ = new System.Windows.Forms.TextBox();
            this.txbPass_ = new System.Windows.Forms.TextBox();
            this.btnCancel_ = new System.Windows.Forms.Button();
            this.btnLogin_ = new System.Windows.Forms.Button();
            this.labUserID_ = new System.Windows.Forms.Label();
            this.labMsg_ = new System.Windows.Forms.Label();
            this.labPass_ = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // labUrl_
            // 
            this.labUrl_.AutoSize = true;
            this.labUrl_.Location = new System.Drawing.Point(12, 9);
            this.labUrl_.Name = "labUrl_";
            this.labUrl_.Size = new System.Drawing.Size(27, 12);
            this.labUrl_.TabIndex = 0;
            this.labUrl_.Text = "URL";
            // 
            // labUrlStr_
            // 
            this.labUrlStr_.AutoSize = true;
            this.labUrlStr_.Location = new System.Drawing.Point(48, 9);
            this.labUrlStr_.Name = "labUrlStr_";
            this.labUrlStr_.Size = new System.Drawing.Size(389, 12);
            this.labUrlStr_.TabIndex = 1;
            this.labUrlStr_.Text = "■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■";
            // 
            // txbUserID_
            // 
            this.txbUserID_.Location = new System.Drawing.Point(50, 87);
            this.txbUserID_.MaxLength = 16;
            this.txbUserID_.Name = "txbUserID_";
            this.txbUserID_.Size = new System.Drawing.Size(359, 19);
            this.txbUserID_.TabIndex = 4;
            // 
            // txbPass_
            // 
            this.txbPass_.Location = new System.Drawing.Point(50, 134);
            this.txbPass_.MaxLength = 32;
            this.txbPass_.Name = "txbPass_";
            this.txbPass_.PasswordChar = '●';
            this.txbPass_.Size = new System.Drawing.Size(359, 19);
            this.txbPass_.TabIndex = 6;
            // 
            // btnCancel_
            // 
            this.btnCancel_.Location = new System.Drawing.Point(50, 159);
            this.btnCancel_.Name = "btnCancel_";
            this.btnCancel_.Size = new System.Drawing.Size(75, 23);
            this.btnCancel_.TabIndex = 7;
            this.btnCancel_.Text = "キャンセル";
            this.btnCancel_.UseVisualStyleBackColor = true;
            this.btnCancel_.Click += new System.EventHandler(this.btnCancel__Click);
            // 
            // btnLogin_
            // 
            this.btnLogin_.Location = new System.Drawing.Point(334, 159);
            this.btnLogin_.Name = "btnLogin_";
            this.btnLogin_.Size = new System.Drawing.Size(75, 23);
            this.btnLogin_.TabIndex = 8;
            this.btnLogin_.Text = "ログイン";
            this.btnLogin_.UseVisualStyleBackColor = true;
            this.btnLogin_.Click += new System.EventHandler(this.btnLogin__Click);
            // 
            // labUserID_
            // 
            this.labUserID_.AutoSize = true;
            this.labUserID_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "LoginCtrl_UserID", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labUserID_.Location = new System.Drawing.Point(48, 72);
            this.labUserID_.Name = "labUserID_";
            this.labUserID_.Size = new System.Drawing.Size(46, 12);
            this.labUserID_.TabIndex = 3;
            this.labUserID_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.LoginCtrl_UserID;
            // 
            // labMsg_
            // 
            this.labMsg_.AutoSize = true;
            this.labMsg_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "LoginCtrl_Msg", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labMsg_.Location = new System.Drawing.Point(12, 33);
            this.labMsg_.Name = "labMsg_";
            this.labMsg_.Size = new System.Drawing.Size(315, 12);
            this.labMsg_.TabIndex = 2;
            this.labMsg_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.LoginCtrl_Msg;
            // 
            // labPass_
            // 
            this.labPass_.AutoSize = true;
            this.labPass_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "LoginCtrl_Pass", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labPass_.Location = new System.Drawing.Point(48, 119);
            this.labPass_.Name = "labPass_";
            this.labPass_.Size = new System.Drawing.Size(52, 12);
            this.labPass_.TabIndex = 5;
            this.labPass_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.LoginCtrl_Pass;
            // 
            // S1CLOCLoginCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(440, 193);
            this.Controls.Add(this.txbPass_);
            this.Controls.Add(this.txbUserID_);
            this.Controls.Add(this.labUserID_);
            this.Controls.Add(this.labPass_);
            this.Controls.Add(this.btnLogin_);
            this.Controls.Add(this.btnCancel_);
            this.Controls.Add(this.labMsg_);
            this.Controls.Add(this.labUrlStr_);
            this.Controls.Add(this.labUrl_);
            this.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "LoginCtrl_Title", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.MaximumSize = new System.Drawing.Size(456, 232);
            this.MinimumSize = new System.Drawing.Size(456, 232);
            this.Name = "S1CLOCLoginCtrl";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.LoginCtrl_Title;
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
