namespace com.pelvitia.mc.s1.cl
{
    partial class S1CLOCArriveConfirmCtrl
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
        /// デザイナー サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディターで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.labUrlStr_ = new System.Windows.Forms.Label();
            this.labUrl_ = new System.Windows.Forms.Label();
            this.btnOK_ = new System.Windows.Forms.Button();
            this.webResult_ = new Microsoft.Web.WebView2.WinForms.WebView2();
            ((System.ComponentModel.ISupportInitialize)(this.webResult_)).BeginInit();
            this.SuspendLayout();
            // 
            // labUrlStr_
            // 
            this.labUrlStr_.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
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
            // btnOK_
            // 
            this.btnOK_.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK_.Location = new System.Drawing.Point(675, 267);
            this.btnOK_.Name = "btnOK_";
            this.btnOK_.Size = new System.Drawing.Size(75, 23);
            this.btnOK_.TabIndex = 4;
            this.btnOK_.Text = "確認";
            this.btnOK_.UseVisualStyleBackColor = true;
            this.btnOK_.Click += new System.EventHandler(this.btnOK__Click);
            // 
            // webResult_
            // 
            this.webResult_.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)));
            this.webResult_.CreationProperties = null;
            this.webResult_.DefaultBackgroundColor = System.Drawing.Color.White;
            this.webResult_.Location = new System.Drawing.Point(12, 34);
            this.webResult_.MinimumSize = new System.Drawing.Size(20, 20);
            this.webResult_.Name = "webResult_";
            this.webResult_.Size = new System.Drawing.Size(738, 227);
            this.webResult_.TabIndex = 3;
            this.webResult_.ZoomFactor = 1D;
            // 
            // S1CLOCArriveConfirmCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ArriveConfirmCtrl_Size;
            this.Controls.Add(this.webResult_);
            this.Controls.Add(this.btnOK_);
            this.Controls.Add(this.labUrlStr_);
            this.Controls.Add(this.labUrl_);
            this.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "ArriveConfirmCtrl_Title", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.DataBindings.Add(new System.Windows.Forms.Binding("ClientSize", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default, "ArriveConfirmCtrl_Size", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.MaximumSize = new System.Drawing.Size(816, 737);
            this.MinimumSize = new System.Drawing.Size(816, 725);
            this.Name = "S1CLOCArriveConfirmCtrl";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ArriveConfirmCtrl_Title;
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.S1CLOCArriveConfirmCtrl_FormClosed);
            ((System.ComponentModel.ISupportInitialize)(this.webResult_)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label labUrlStr_;
        private System.Windows.Forms.Label labUrl_;
        private System.Windows.Forms.Button btnOK_;
        private Microsoft.Web.WebView2.WinForms.WebView2 webResult_;
    }
}
