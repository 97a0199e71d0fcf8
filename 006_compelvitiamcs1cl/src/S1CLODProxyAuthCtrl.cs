/*
 * Modal dialog that asks for a proxy user ID and password. The caller sets ProxyServerUrl, which
 * puts the host into the title through WINDOW_TITLE, then shows the form and reads UserID and
 * Password after an OK result. Setting DialogResult in either button handler closes a form shown
 * with ShowDialog. The text box values are copied only on OK, so after Cancel or closing the
 * window both properties stay empty strings.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Reflection;

namespace com.pelvitia.mc.s1.cl
{
	public class S1CLODProxyAuthCtrl : Form
	{
		private const String WINDOW_TITLE = "{0} に接続";
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.TextBox txbPass_;
		private System.Windows.Forms.TextBox txbUserID_;
		private System.Windows.Forms.Button btnLogin_;
		private System.Windows.Forms.Button btnCancel_;
		private System.Windows.Forms.Label labPass_;
		private System.Windows.Forms.Label labUserID_;
		private System.Windows.Forms.Label labMsg_;
		private String className_ = "";
		private String userid_ = "";
		private String passwd_ = "";

		public S1CLODProxyAuthCtrl()
		{
			// Log entries from this form use the product name in place of a class name.
			className_ = Application.ProductName;
			String methodName = MethodBase.GetCurrentMethod().Name;
			S1CLCMLog.trace(className_, methodName, (int)Consts.METHOD_SEQ.START, "ENTER");

			InitializeComponent();

			S1CLCMLog.trace(className_, methodName, (int)Consts.METHOD_SEQ.END, "EXIT");
		}

		/// <summary>
		/// OK（ログイン）ボタン押下
		///	フォーム情報を保持し、ダイアログを閉じる
		/// </summary>
		private void btnLogin__Click(object sender, EventArgs e)
		{
			String methodName = MethodBase.GetCurrentMethod().Name;
			S1CLCMLog.trace(className_, methodName, (int)Consts.METHOD_SEQ.START, "ENTER");

			// Both buttons are disabled so that a second click cannot run while the dialog closes;
			// nothing here enables them again.
			buttonEnable(false);

			// ダイアログ設定
			DialogResult = DialogResult.OK;
			userid_ = txbUserID_.Text;
			passwd_ = txbPass_.Text;

			S1CLCMLog.trace(className_, methodName, (int)Consts.METHOD_SEQ.END, "EXIT");
		}

		/// <summary>
		/// プロキシ認証用ユーザID取得。
		/// </summary>
		/// <value>ユーザID</value>
		public String UserID
		{
			get { return userid_; }
		}

		/// <summary>
		/// プロキシ認証用パスワード取得。
		/// </summary>
		/// <value>パスワード</value>
		public String Password
		{
			get { return passwd_; }
		}

		/// <summary>
		/// Cancel（キャンセル）ボタン押下。
		/// ダイアログを閉じる
		/// </summary>
		private void btnCancel__Click(object sender, EventArgs e)
		{
			String methodName = MethodBase.GetCurrentMethod().Name;
			S1CLCMLog.trace(className_, methodName, (int)Consts.METHOD_SEQ.START, "ENTER");

			buttonEnable(false);
			DialogResult = DialogResult.Cancel;

			S1CLCMLog.trace(className_, methodName, (int)Consts.METHOD_SEQ.END, "EXIT");
		}

		/// <summary>
		/// プロキシURL（ホスト名:ポート番号）を本フォームへセットする。
		/// </summary>
		/// <value>文字列</value>
		public String ProxyServerUrl
		{
			// For example, setting "host:8080" gives the title "host:8080 に接続".
			set { this.Text = String.Format(WINDOW_TITLE ,value); }
		}

		/// <summary>
		/// ボタンの使用可否設定。
		/// </summary>
		/// <param name="enabled">使用可否フラグ</param>
		private void buttonEnable(bool enabled)
		{
			String methodName = "buttonEnable";
			S1CLCMLog.trace(className_, methodName, (int)Consts.METHOD_SEQ.START, "ENTER");

			btnLogin_.Enabled = enabled;
			btnCancel_.Enabled = enabled;
			
			S1CLCMLog.trace(className_, methodName, (int)Consts.METHOD_SEQ.START, "EIXT");
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}


		/// <summary>
		/// Builds a fixed-size tool window whose minimum and maximum sizes are equal. The user ID
		/// field accepts up to 16 characters and the password field up to 32, shown masked.
		/// </summary>
		private void InitializeComponent()
		{

			this.txbPass_ = new System.Windows.Forms.TextBox();
			this.txbUserID_ = new System.Windows.Forms.TextBox();
			this.btnLogin_ = new System.Windows.Forms.Button();
			this.btnCancel_ = new System.Windows.Forms.Button();
			this.labMsg_ = new System.Windows.Forms.Label();
			this.labUserID_ = new System.Windows.Forms.Label();
			this.labPass_ = new System.Windows.Forms.Label();
			this.SuspendLayout();
			
			// パスワード
			this.txbPass_.Location = new System.Drawing.Point(74, 72);
			this.txbPass_.MaxLength = 32;
			this.txbPass_.Name = "txbPass_";
			this.txbPass_.PasswordChar = '●';
			this.txbPass_.Size = new System.Drawing.Size(211, 19);
			this.txbPass_.TabIndex = 9;
			
			// ユーザID
			this.txbUserID_.Location = new System.Drawing.Point(74, 39);
			this.txbUserID_.MaxLength = 16;
			this.txbUserID_.Name = "txbUserID_";
			this.txbUserID_.Size = new System.Drawing.Size(211, 19);
			this.txbUserID_.TabIndex = 8;
			
			// OKボタン
			this.btnLogin_.Location = new System.Drawing.Point(129, 97);
			this.btnLogin_.Name = "btnLogin_";
			this.btnLogin_.Size = new System.Drawing.Size(75, 23);
			this.btnLogin_.TabIndex = 10;
			this.btnLogin_.Text = "OK";
			this.btnLogin_.UseVisualStyleBackColor = true;
			this.btnLogin_.Click += new System.EventHandler(this.btnLogin__Click);
			
			// キャンセルボタン
			this.btnCancel_.Location = new System.Drawing.Point(210, 97);
			this.btnCancel_.Name = "btnCancel_";
			this.btnCancel_.Size = new System.Drawing.Size(75, 23);
			this.btnCancel_.TabIndex = 11;
			this.btnCancel_.Text = "キャンセル";
			this.btnCancel_.UseVisualStyleBackColor = true;
			this.btnCancel_.Click += new System.EventHandler(this.btnCancel__Click);
			
			// メッセージ
			this.labMsg_.AutoSize = true;
			this.labMsg_.Location = new System.Drawing.Point(14, 9);
			this.labMsg_.Name = "labMsg_";
			this.labMsg_.Size = new System.Drawing.Size(58, 12);
			this.labMsg_.TabIndex = 14;
			this.labMsg_.Text = Properties.Settings.Default.ProxyAuthCtrl_Msg;
			
			// ユーザID
			this.labUserID_.AutoSize = true;
			this.labUserID_.Location = new System.Drawing.Point(14, 42);
			this.labUserID_.Name = "labUserID_";
			this.labUserID_.Size = new System.Drawing.Size(49, 12);
			this.labUserID_.TabIndex = 13;
			this.labUserID_.Text = Properties.Settings.Default.ProxyAuthCtrl_UserID;
			
			// パスワード
			this.labPass_.AutoSize = true;
			this.labPass_.Location = new System.Drawing.Point(14, 75);
			this.labPass_.Name = "labPass_";
			this.labPass_.Size = new System.Drawing.Size(54, 12);
			this.labPass_.TabIndex = 12;
			this.labPass_.Text = Properties.Settings.Default.ProxyAuthCtrl_Pass;
			
			// フォーム設定
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(307, 137);
			this.Controls.Add(this.labMsg_);
			this.Controls.Add(this.labUserID_);
			this.Controls.Add(this.labPass_);
			this.Controls.Add(this.txbPass_);
			this.Controls.Add(this.txbUserID_);
			this.Controls.Add(this.btnLogin_);
			this.Controls.Add(this.btnCancel_);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.MaximumSize = new System.Drawing.Size(323, 176);
			this.MinimumSize = new System.Drawing.Size(323, 176);
			this.Name = "S1CLODProxyAuthCtrl";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "■■■ に接続";
			
			this.ResumeLayout(false);
			this.PerformLayout();
			
		}
		
	}
}
