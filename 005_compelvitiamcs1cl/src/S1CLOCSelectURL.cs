/*
 * A modal list box for picking one URL title. The constructor fills the list and preselects the
 * first entry. Connect sets DialogResult to OK and Cancel sets it to No. SelectedItem hands back
 * the chosen string only when the result is OK, and otherwise returns null.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;


namespace com.pelvitia.mc.s1.cl {
    /// <summary>
    /// [サブメニューのURL選択ウインドウ]
    /// </summary>
    public class S1CLOCSelectURL : System.Windows.Forms.Form {

        protected bool isSilentMode_;

        /// <summary>
        /// コンストラクタ
        /// <param name="urls">URLのタイトル一覧文字列</param>
        /// </summary>
        public S1CLOCSelectURL(String[] urls) {

            InitializeComponent();

            // A null array throws here. An empty one leaves the list with nothing selected, so
            // Connect still yields OK but SelectedItem returns null.
            if (urls.Length != 0) {
                // リストボックスにURLのタイトルを追加
                lsvUrlList_.Items.AddRange(urls);

                // 最初にタイトルを選択しておく
                lsvUrlList_.SetSelected(0, true);
            } //if

            // 結果を初期化
            DialogResult = DialogResult.No;
            // Snapshot of the main controller's silent mode flag, taken once when the form is
            // built.
            isSilentMode_ = S1CLOCMainCtrl.IsSilentMode;

        } // S1CLOCSelectURL

        /// <summary>
        /// [キャンセル]ボタンのクリック時の動作
        /// </summary>
        private void btnCancel__Click(Object sender, EventArgs e) {
            DialogResult = DialogResult.No;
            Close();

        } // btnCancel__Click

        /// <summary>
        /// [接続]ボタンのクリック時の動作
        /// </summary>
        private void btnConnect__Click(Object sender, EventArgs e) {
            DialogResult = DialogResult.OK;
            // Close also ends the form when it was shown modelessly, where setting DialogResult
            // alone does not close it.
            Close();

        } // btnConnect__Click

        /// <summary>
        /// 選択されたURLを返す
        /// </summary>
        internal String SelectedItem {
            get {
                // Closing a modal form with the title-bar button gives Cancel, so that path also
                // returns null.
                if (DialogResult == DialogResult.OK) {
                    return (String)lsvUrlList_.SelectedItem;
                }
                return null;

            } // get
        } // SelectedItem  

        /// <summary>
        /// フォームが破棄されるときに
        /// 使用されているリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true、
        /// 破棄しない場合は false。</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        } // Dispose

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。　
        /// このメソッドの内容をコード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent() {
            this.lsvUrlList_ = new System.Windows.Forms.ListBox();
            this.labUrls_ = new System.Windows.Forms.Label();
            this.btnConnect_ = new System.Windows.Forms.Button();
            this.btnCancel_ = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lsvUrlList_
            // 
            this.lsvUrlList_.FormattingEnabled = true;
            this.lsvUrlList_.ItemHeight = 12;
            this.lsvUrlList_.Location = new System.Drawing.Point(12, 35);
            this.lsvUrlList_.Name = "lsvUrlList_";
            this.lsvUrlList_.Size = new System.Drawing.Size(483, 88);
            this.lsvUrlList_.TabIndex = 0;
            // 
            // labUrls_
            // 
            this.labUrls_.AutoSize = true;
            this.labUrls_.Location = new System.Drawing.Point(12, 9);
            this.labUrls_.Name = "labUrls_";
            this.labUrls_.Size = new System.Drawing.Size(47, 12);
            this.labUrls_.TabIndex = 1;
            this.labUrls_.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.SelectURLCtrl_Urls;
            // 
            // btnConnect_
            // 
            this.btnConnect_.Location = new System.Drawing.Point(339, 129);
            this.btnConnect_.Name = "btnConnect_";
            this.btnConnect_.Size = new System.Drawing.Size(75, 23);
            this.btnConnect_.TabIndex = 2;
            this.btnConnect_.Text = "接続";
            this.btnConnect_.UseVisualStyleBackColor = true;
            this.btnConnect_.Click += new System.EventHandler(this.btnConnect__Click);
            // 
            // btnCancel_
            // 
            this.btnCancel_.Location = new System.Drawing.Point(420, 129);
            this.btnCancel_.Name = "btnCancel_";
            this.btnCancel_.Size = new System.Drawing.Size(75, 23);
            this.btnCancel_.TabIndex = 3;
            this.btnCancel_.Text = "キャンセル";
            this.btnCancel_.UseVisualStyleBackColor = true;
            this.btnCancel_.Click += new System.EventHandler(this.btnCancel__Click);
            // 
            // S1CLOCSelectURL
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(507, 165);
            this.Controls.Add(this.btnCancel_);
            this.Controls.Add(this.btnConnect_);
            this.Controls.Add(this.labUrls_);
            this.Controls.Add(this.lsvUrlList_);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.MaximumSize = new System.Drawing.Size(523, 204);
            this.MinimumSize = new System.Drawing.Size(523, 204);
            this.Name = "S1CLOCSelectURL";
            this.Text = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.SelectURLCtrl_Title;
            this.ResumeLayout(false);
            this.PerformLayout();

        } // InitializeComponent

        /// <summary>
        /// 必要なデザイナ変数
        /// </summary>
        private System.ComponentModel.IContainer components;
        private ListBox lsvUrlList_;
        private Label labUrls_;
        private Button btnConnect_;
        private Button btnCancel_;
    } // S1CLOCSelectURL
} // com.pelvitia.mc.s1.cl
