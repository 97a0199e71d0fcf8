namespace com.pelvitia.mc.s1.cl
{
    partial class S1CLOCCorrespondenceMailCtrl
    {
        /// <summary>
        /// 必要なデザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows フォーム デザイナーで生成されたコード

        /// <summary>
        /// デザイナー サポートに必要なメソッドです。
        /// </summary>
        private void InitializeComponent()
        {
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.txbColmn_ = new System.Windows.Forms.TextBox();
            this.labUrlStr_ = new System.Windows.Forms.Label();
            this.labUrl_ = new System.Windows.Forms.Label();
            this.txbMailText_ = new System.Windows.Forms.TextBox();
            this.txbMailTitle_ = new System.Windows.Forms.TextBox();
            this.chbMailSend_ = new System.Windows.Forms.CheckBox();
            this.pnlMailTitleHeader_ = new System.Windows.Forms.Panel();
            this.labMailTitle_ = new System.Windows.Forms.Label();
            this.pnlMailBody_ = new System.Windows.Forms.Panel();
            this.pnlMailTextHeader_ = new System.Windows.Forms.Panel();
            this.labMailText_ = new System.Windows.Forms.Label();
            this.pnlCorrespondenceHeader_ = new System.Windows.Forms.Panel();
            this.labCorrespondence_ = new System.Windows.Forms.Label();
            this.pnlCorrespondenceBody_ = new System.Windows.Forms.Panel();
            this.labMailMsg_ = new System.Windows.Forms.Label();
            this.labMsg_ = new System.Windows.Forms.Label();
            this.pnlMailTitleHeader_.SuspendLayout();
            this.pnlMailTextHeader_.SuspendLayout();
            this.pnlCorrespondenceHeader_.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.Location = new System.Drawing.Point(353, 437);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 14;
            this.btnOK.Text = "次へ";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnCancel.Location = new System.Drawing.Point(21, 437);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 13;
            this.btnCancel.Text = "キャンセル";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // txbColmn_
            // 
            this.txbColmn_.Location = new System.Drawing.Point(35, 100);
            this.txbColmn_.MaxLength = 1024;
            this.txbColmn_.Multiline = true;
            this.txbColmn_.Name = "txbColmn_";
            this.txbColmn_.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txbColmn_.Size = new System.Drawing.Size(382, 127);
            this.txbColmn_.TabIndex = 3;
            this.txbColmn_.TextChanged += new System.EventHandler(this.txbColmn_TextChanged);
            // 
            // labUrlStr_
            // 
            this.labUrlStr_.AutoSize = true;
            this.labUrlStr_.Location = new System.Drawing.Point(48, 7);
            this.labUrlStr_.Name = "labUrlStr_";
            this.labUrlStr_.Size = new System.Drawing.Size(389, 12);
            this.labUrlStr_.TabIndex = 1;
            this.labUrlStr_.Text = "■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■";
            // 
            // labUrl_
            // 
            this.labUrl_.AutoSize = true;
            this.labUrl_.Location = new System.Drawing.Point(12, 7);
            this.labUrl_.Name = "labUrl_";
            this.labUrl_.Size = new System.Drawing.Size(27, 12);
            this.labUrl_.TabIndex = 0;
            this.labUrl_.Text = "URL";
            // 
            // txbMailText_
            // 
            this.txbMailText_.Location = new System.Drawing.Point(35, 394);
            this.txbMailText_.MaxLength = 1024;
            this.txbMailText_.Multiline = true;
            this.txbMailText_.Name = "txbMailText_";
            this.txbMailText_.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txbMailText_.Size = new System.Drawing.Size(382, 37);
            this.txbMailText_.TabIndex = 12;
            // 
            // txbMailTitle_
            // 
            this.txbMailTitle_.Location = new System.Drawing.Point(35, 340);
            this.txbMailTitle_.MaxLength = 256;
            this.txbMailTitle_.Name = "txbMailTitle_";
            this.txbMailTitle_.Size = new System.Drawing.Size(382, 19);
            this.txbMailTitle_.TabIndex = 9;
            // 
            // chbMailSend_
            // 
            this.chbMailSend_.AutoSize = true;
            this.chbMailSend_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "CorrespondenceMailCtrl_MailSendMsg", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.chbMailSend_.Location = new System.Drawing.Point(21, 289);
            this.chbMailSend_.Name = "chbMailSend_";
            this.chbMailSend_.Size = new System.Drawing.Size(95, 16);
            this.chbMailSend_.TabIndex = 5;
            this.chbMailSend_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.CorrespondenceMailCtrl_MailSendMsg;
            this.chbMailSend_.UseVisualStyleBackColor = true;
            // 
            // pnlMailTitleHeader_
            // 
            this.pnlMailTitleHeader_.BackColor = System.Drawing.Color.Blue;
            this.pnlMailTitleHeader_.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlMailTitleHeader_.Controls.Add(this.labMailTitle_);
            this.pnlMailTitleHeader_.Location = new System.Drawing.Point(21, 311);
            this.pnlMailTitleHeader_.Name = "pnlMailTitleHeader_";
            this.pnlMailTitleHeader_.Size = new System.Drawing.Size(407, 23);
            this.pnlMailTitleHeader_.TabIndex = 7;
            // 
            // labMailTitle_
            // 
            this.labMailTitle_.AutoSize = true;
            this.labMailTitle_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "CorrespondenceMailCtrl_MailTitle", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labMailTitle_.ForeColor = System.Drawing.Color.White;
            this.labMailTitle_.Location = new System.Drawing.Point(3, 4);
            this.labMailTitle_.Name = "labMailTitle_";
            this.labMailTitle_.Size = new System.Drawing.Size(68, 12);
            this.labMailTitle_.TabIndex = 8;
            this.labMailTitle_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.CorrespondenceMailCtrl_MailTitle;
            // 
            // pnlMailBody_
            // 
            this.pnlMailBody_.BackColor = System.Drawing.Color.White;
            this.pnlMailBody_.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlMailBody_.Location = new System.Drawing.Point(21, 311);
            this.pnlMailBody_.Name = "pnlMailBody_";
            this.pnlMailBody_.Size = new System.Drawing.Size(407, 160);
            this.pnlMailBody_.TabIndex = 6;
            // 
            // pnlMailTextHeader_
            // 
            this.pnlMailTextHeader_.BackColor = System.Drawing.Color.Blue;
            this.pnlMailTextHeader_.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlMailTextHeader_.Controls.Add(this.labMailText_);
            this.pnlMailTextHeader_.Location = new System.Drawing.Point(21, 365);
            this.pnlMailTextHeader_.Name = "pnlMailTextHeader_";
            this.pnlMailTextHeader_.Size = new System.Drawing.Size(407, 23);
            this.pnlMailTextHeader_.TabIndex = 10;
            // 
            // labMailText_
            // 
            this.labMailText_.AutoSize = true;
            this.labMailText_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "CorrespondenceMailCtrl_MailText", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labMailText_.ForeColor = System.Drawing.Color.White;
            this.labMailText_.Location = new System.Drawing.Point(3, 5);
            this.labMailText_.Name = "labMailText_";
            this.labMailText_.Size = new System.Drawing.Size(57, 12);
            this.labMailText_.TabIndex = 11;
            this.labMailText_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.CorrespondenceMailCtrl_MailText;
            // 
            // pnlCorrespondenceHeader_
            // 
            this.pnlCorrespondenceHeader_.BackColor = System.Drawing.Color.Blue;
            this.pnlCorrespondenceHeader_.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlCorrespondenceHeader_.Controls.Add(this.labCorrespondence_);
            this.pnlCorrespondenceHeader_.Location = new System.Drawing.Point(21, 71);
            this.pnlCorrespondenceHeader_.Name = "pnlCorrespondenceHeader_";
            this.pnlCorrespondenceHeader_.Size = new System.Drawing.Size(407, 23);
            this.pnlCorrespondenceHeader_.TabIndex = 11;
            // 
            // labCorrespondence_
            // 
            this.labCorrespondence_.AutoSize = true;
            this.labCorrespondence_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "CorrespondenceMailCtrl_Column", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labCorrespondence_.ForeColor = System.Drawing.Color.White;
            this.labCorrespondence_.Location = new System.Drawing.Point(3, 5);
            this.labCorrespondence_.Name = "labCorrespondence_";
            this.labCorrespondence_.Size = new System.Drawing.Size(41, 12);
            this.labCorrespondence_.TabIndex = 12;
            this.labCorrespondence_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.CorrespondenceMailCtrl_Column;
            // 
            // pnlCorrespondenceBody_
            // 
            this.pnlCorrespondenceBody_.BackColor = System.Drawing.Color.White;
            this.pnlCorrespondenceBody_.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlCorrespondenceBody_.Location = new System.Drawing.Point(21, 71);
            this.pnlCorrespondenceBody_.Name = "pnlCorrespondenceBody_";
            this.pnlCorrespondenceBody_.Size = new System.Drawing.Size(407, 165);
            this.pnlCorrespondenceBody_.TabIndex = 10;
            // 
            // labMailMsg_
            // 
            this.labMailMsg_.AutoSize = true;
            this.labMailMsg_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "CorrespondenceMailCtrl_MailMsg", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labMailMsg_.Location = new System.Drawing.Point(19, 250);
            this.labMailMsg_.Name = "labMailMsg_";
            this.labMailMsg_.Size = new System.Drawing.Size(181, 12);
            this.labMailMsg_.TabIndex = 4;
            this.labMailMsg_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.CorrespondenceMailCtrl_MailMsg;
            // 
            // labMsg_
            // 
            this.labMsg_.AutoSize = true;
            this.labMsg_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "CorrespondenceMailCtrl_Msg", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labMsg_.Location = new System.Drawing.Point(12, 32);
            this.labMsg_.Name = "labMsg_";
            this.labMsg_.Size = new System.Drawing.Size(310, 12);
            this.labMsg_.TabIndex = 2;
            this.labMsg_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.CorrespondenceMailCtrl_Msg;
            // 
            // S1CLOCCorrespondenceMailCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(449, 472);
            this.Controls.Add(this.chbMailSend_);
            this.Controls.Add(this.pnlMailTextHeader_);
            this.Controls.Add(this.pnlMailTitleHeader_);
            this.Controls.Add(this.txbMailTitle_);
            this.Controls.Add(this.txbMailText_);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.pnlMailBody_);
            this.Controls.Add(this.pnlCorrespondenceHeader_);
            this.Controls.Add(this.txbColmn_);
            this.Controls.Add(this.pnlCorrespondenceBody_);
            this.Controls.Add(this.labMailMsg_);
            this.Controls.Add(this.labMsg_);
            this.Controls.Add(this.labUrlStr_);
            this.Controls.Add(this.labUrl_);
            this.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "CorrespondenceMailCtrl_Title", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.MaximumSize = new System.Drawing.Size(465, 511);
            this.MinimumSize = new System.Drawing.Size(465, 511);
            this.Name = "S1CLOCCorrespondenceMailCtrl";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.CorrespondenceMailCtrl_Title;
            this.pnlMailTitleHeader_.ResumeLayout(false);
            this.pnlMailTitleHeader_.PerformLayout();
            this.pnlMailTextHeader_.ResumeLayout(false);
            this.pnlMailTextHeader_.PerformLayout();
            this.pnlCorrespondenceHeader_.ResumeLayout(false);
            this.pnlCorrespondenceHeader_.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.TextBox txbColmn_;
        private System.Windows.Forms.Label labCorrespondence_;
        private System.Windows.Forms.Label labMsg_;
        private System.Windows.Forms.Label labUrlStr_;
        private System.Windows.Forms.Label labUrl_;
        private System.Windows.Forms.TextBox txbMailText_;
        private System.Windows.Forms.Label labMailText_;
        private System.Windows.Forms.Label labMailTitle_;
        private System.Windows.Forms.TextBox txbMailTitle_;
        private System.Windows.Forms.CheckBox chbMailSend_;
        private System.Windows.Forms.Label labMailMsg_;
        private System.Windows.Forms.Panel pnlMailTitleHeader_;
        private System.Windows.Forms.Panel pnlMailBody_;
        private System.Windows.Forms.Panel pnlMailTextHeader_;
        private System.Windows.Forms.Panel pnlCorrespondenceHeader_;
        private System.Windows.Forms.Panel pnlCorrespondenceBody_;
    }
}
