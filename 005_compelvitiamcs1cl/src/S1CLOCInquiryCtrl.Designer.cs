namespace com.pelvitia.mc.s1.cl
{
    partial class S1CLOCInquiryCtrl
    {
        /// <summary>
        /// 必要なデザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows フォーム デザイナーで生成されたコード

        private void InitializeComponent()
        {
            this.labUrlStr_ = new System.Windows.Forms.Label();
            this.labUrl_ = new System.Windows.Forms.Label();
            this.labMsg_ = new System.Windows.Forms.Label();
            this.txbInquiryNum_ = new System.Windows.Forms.TextBox();
            this.labInquiryNum_ = new System.Windows.Forms.Label();
            this.btnLogin_ = new System.Windows.Forms.Button();
            this.btnCancel_ = new System.Windows.Forms.Button();
            this.SuspendLayout();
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
            // labUrl_
            // 
            this.labUrl_.AutoSize = true;
            this.labUrl_.Location = new System.Drawing.Point(12, 9);
            this.labUrl_.Name = "labUrl_";
            this.labUrl_.Size = new System.Drawing.Size(27, 12);
            this.labUrl_.TabIndex = 0;
            this.labUrl_.Text = "URL";
            // 
            // labMsg_
            // 
            this.labMsg_.AutoSize = true;
            this.labMsg_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "InquiryCtrl_Msg", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labMsg_.Location = new System.Drawing.Point(12, 34);
            this.labMsg_.Name = "labMsg_";
            this.labMsg_.Size = new System.Drawing.Size(413, 60);
            this.labMsg_.TabIndex = 2;
            this.labMsg_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.InquiryCtrl_Msg;
            // 
            // txbInquiryNum_
            // 
            this.txbInquiryNum_.Location = new System.Drawing.Point(82, 88);
            this.txbInquiryNum_.Name = "txbInquiryNum_";
            this.txbInquiryNum_.Size = new System.Drawing.Size(289, 19);
            this.txbInquiryNum_.TabIndex = 4;
            // 
            // labInquiryNum_
            // 
            this.labInquiryNum_.AutoSize = true;
            this.labInquiryNum_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "InquiryCtrl_InquiryNum", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labInquiryNum_.Location = new System.Drawing.Point(80, 74);
            this.labInquiryNum_.Name = "labInquiryNum_";
            this.labInquiryNum_.Size = new System.Drawing.Size(65, 12);
            this.labInquiryNum_.TabIndex = 3;
            this.labInquiryNum_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.InquiryCtrl_InquiryNum;
            // 
            // btnLogin_
            // 
            this.btnLogin_.Location = new System.Drawing.Point(296, 113);
            this.btnLogin_.Name = "btnLogin_";
            this.btnLogin_.Size = new System.Drawing.Size(75, 23);
            this.btnLogin_.TabIndex = 6;
            this.btnLogin_.Text = "ログイン";
            this.btnLogin_.UseVisualStyleBackColor = true;
            this.btnLogin_.Click += new System.EventHandler(this.btnLogin__Click);
            // 
            // btnCancel_
            // 
            this.btnCancel_.Location = new System.Drawing.Point(82, 113);
            this.btnCancel_.Name = "btnCancel_";
            this.btnCancel_.Size = new System.Drawing.Size(75, 23);
            this.btnCancel_.TabIndex = 5;
            this.btnCancel_.Text = "キャンセル";
            this.btnCancel_.UseVisualStyleBackColor = true;
            this.btnCancel_.Click += new System.EventHandler(this.btnCancel__Click);
            // 
            // S1CLOCInquiryCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(451, 147);
            this.Controls.Add(this.txbInquiryNum_);
            this.Controls.Add(this.labInquiryNum_);
            this.Controls.Add(this.btnLogin_);
            this.Controls.Add(this.btnCancel_);
            this.Controls.Add(this.labMsg_);
            this.Controls.Add(this.labUrlStr_);
            this.Controls.Add(this.labUrl_);
            this.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "InquiryCtrl_Title", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.Name = "S1CLOCInquiryCtrl";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.InquiryCtrl_Title;
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label labMsg_;
        private System.Windows.Forms.Label labUrlStr_;
        private System.Windows.Forms.Label labUrl_;
        private System.Windows.Forms.TextBox txbInquiryNum_;
        private System.Windows.Forms.Label labInquiryNum_;
        private System.Windows.Forms.Button btnLogin_;
        private System.Windows.Forms.Button btnCancel_;
    }
}
