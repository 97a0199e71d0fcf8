namespace com.pelvitia.mc.s1.cl
{
    partial class S1CLOCCorrespondenceCtrl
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
            this.labMsg_ = new System.Windows.Forms.Label();
            this.labUrlStr_ = new System.Windows.Forms.Label();
            this.labUrl_ = new System.Windows.Forms.Label();
            this.labCorrespondence_ = new System.Windows.Forms.Label();
            this.txbColmn_ = new System.Windows.Forms.TextBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.pnlCorrespondenceHeader_ = new System.Windows.Forms.Panel();
            this.pnlCorrespondenceBody_ = new System.Windows.Forms.Panel();
            this.pnlCorrespondenceHeader_.SuspendLayout();
            this.SuspendLayout();
            // 
            // labMsg_
            // 
            this.labMsg_.AutoSize = true;
            this.labMsg_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "CorrespondenceCtrl_Msg", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labMsg_.Location = new System.Drawing.Point(12, 34);
            this.labMsg_.Name = "labMsg_";
            this.labMsg_.Size = new System.Drawing.Size(208, 12);
            this.labMsg_.TabIndex = 3;
            this.labMsg_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.CorrespondenceCtrl_Msg;
            // 
            // labUrlStr_
            // 
            this.labUrlStr_.AutoSize = true;
            this.labUrlStr_.Location = new System.Drawing.Point(48, 9);
            this.labUrlStr_.Name = "labUrlStr_";
            this.labUrlStr_.Size = new System.Drawing.Size(389, 12);
            this.labUrlStr_.TabIndex = 2;
            this.labUrlStr_.Text = "■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■";
            // 
            // labUrl_
            // 
            this.labUrl_.AutoSize = true;
            this.labUrl_.Location = new System.Drawing.Point(12, 9);
            this.labUrl_.Name = "labUrl_";
            this.labUrl_.Size = new System.Drawing.Size(27, 12);
            this.labUrl_.TabIndex = 1;
            this.labUrl_.Text = "URL";
            // 
            // labCorrespondence_
            // 
            this.labCorrespondence_.AutoSize = true;
            this.labCorrespondence_.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "CorrespondenceCtrl_Column", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labCorrespondence_.ForeColor = System.Drawing.Color.White;
            this.labCorrespondence_.Location = new System.Drawing.Point(3, 5);
            this.labCorrespondence_.Name = "labCorrespondence_";
            this.labCorrespondence_.Size = new System.Drawing.Size(41, 12);
            this.labCorrespondence_.TabIndex = 9;
            this.labCorrespondence_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.CorrespondenceCtrl_Column;
            // 
            // txbColmn_
            // 
            this.txbColmn_.Location = new System.Drawing.Point(35, 104);
            this.txbColmn_.MaxLength = 1024;
            this.txbColmn_.Multiline = true;
            this.txbColmn_.Name = "txbColmn_";
            this.txbColmn_.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txbColmn_.Size = new System.Drawing.Size(382, 127);
            this.txbColmn_.TabIndex = 4;
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(22, 248);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "キャンセル";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(354, 248);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 6;
            this.btnOK.Text = "次へ";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // pnlCorrespondenceHeader_
            // 
            this.pnlCorrespondenceHeader_.BackColor = System.Drawing.Color.Blue;
            this.pnlCorrespondenceHeader_.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlCorrespondenceHeader_.Controls.Add(this.labCorrespondence_);
            this.pnlCorrespondenceHeader_.Location = new System.Drawing.Point(22, 74);
            this.pnlCorrespondenceHeader_.Name = "pnlCorrespondenceHeader_";
            this.pnlCorrespondenceHeader_.Size = new System.Drawing.Size(407, 23);
            this.pnlCorrespondenceHeader_.TabIndex = 8;
            // 
            // pnlCorrespondenceBody_
            // 
            this.pnlCorrespondenceBody_.BackColor = System.Drawing.Color.White;
            this.pnlCorrespondenceBody_.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlCorrespondenceBody_.Location = new System.Drawing.Point(22, 74);
            this.pnlCorrespondenceBody_.Name = "pnlCorrespondenceBody_";
            this.pnlCorrespondenceBody_.Size = new System.Drawing.Size(407, 168);
            this.pnlCorrespondenceBody_.TabIndex = 7;
            // 
            // S1CLOCCorrespondenceCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(460, 284);
            this.Controls.Add(this.pnlCorrespondenceHeader_);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.txbColmn_);
            this.Controls.Add(this.pnlCorrespondenceBody_);
            this.Controls.Add(this.labMsg_);
            this.Controls.Add(this.labUrlStr_);
            this.Controls.Add(this.labUrl_);
            this.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "CorrespondenceCtrl_Title", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.MaximumSize = new System.Drawing.Size(476, 323);
            this.MinimumSize = new System.Drawing.Size(476, 323);
            this.Name = "S1CLOCCorrespondenceCtrl";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.CorrespondenceCtrl_Title;
            this.pnlCorrespondenceHeader_.ResumeLayout(false);
            this.pnlCorrespondenceHeader_.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label labMsg_;
        private System.Windows.Forms.Label labUrlStr_;
        private System.Windows.Forms.Label labUrl_;
        private System.Windows.Forms.Label labCorrespondence_;
        private System.Windows.Forms.TextBox txbColmn_;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Panel pnlCorrespondenceHeader_;
        private System.Windows.Forms.Panel pnlCorrespondenceBody_;
    }
}
