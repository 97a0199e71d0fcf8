/*
 * Shows a dialog for choosing a certificate, signs an XML document with it (with or without
 * attachment data), and returns the signature bytes and a result code to the code that shows the
 * dialog. On Load, showCert asks an S1CLOASign object for the matching certificates. With none it
 * leaves an empty list. With exactly one it signs at once and closes with OK. With several it
 * fills the list, and the user picks a row and presses Sign. Error paths log the failure, show the
 * formatted message unless silent mode is on, close with DialogResult.Cancel and store the code
 * for ErrorCode. A user cancel, by button or by closing the window, ends with DialogResult.No
 * instead. S1CLOCComparer sorts the list by one column's text, and ColumnClick keeps a direction
 * for each column so that repeated clicks flip it.
 */
using System;
using System.Windows.Forms;
using System.Xml;
using System.Collections;
using System.Reflection;
using com.pelvitia.mc.s1.cl.Properties;
using System.Collections.Specialized;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// 証明書選択画面
    /// </summary>
    public class S1CLOCCertCtrl : System.Windows.Forms.Form
    {
        #region フィールド
        /// <summary>署名対象のXML文書</summary>
        private XmlDocument doc_;
        /// <summary>添付ファイル情報(key：ファイルパス、value：base64で変換した文字列)</summary>
        private Hashtable attachFile_;
        /// <summary>署名値</summary>
        private byte[] sign_;
        /// <summary>エラーコード</summary>
        private string errorCode_;
        /// <summary>署名用オブジェクト</summary>
        private S1CLOASign signer_;
        /// <summary>成功コード</summary>
        private const string SUCCESS_CODE = "0";
        /// <summary>エラーメッセージ</summary>
        private const string MESSAGE = "URL　{0}\n\nコード：{1}\n\n{2}";
        /// <summary>クラス名</summary>
        private string className_;
        /// <summary>ソート順情報</summary>
        private Hashtable sortOrder_;
        /// <summary>ListViewに表示する証明書のリスト</summary>
        private Hashtable certs_;
        /// <summary>ユーザID</summary>
        private string userID_;
        /// <summary>サイレントモード</summary>
        protected bool isSilentMode_;
        /// <summary>デバッグ抑止モード</summary>
        protected bool isIgnoreMode_;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label labUrlStr_;
        private System.Windows.Forms.Label labUrl_;
        /// <summary>
        /// Holds S1CLOCListViewItem rows whose Key is the string index into certs_; the sub-item
        /// order is subject, issuer, serial number, valid date, matching the four column headers.
        /// </summary>
        private System.Windows.Forms.ListView lsvCertList_;
        private System.Windows.Forms.Label labMsg_;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnRedisp;
        /// <summary>
        /// Enabled only while the list has rows; both showCert and buttonEnable keep that rule.
        /// </summary>
        private System.Windows.Forms.Button btnSign;
        private System.Windows.Forms.ColumnHeader clhSubject_;
        private System.Windows.Forms.ColumnHeader clhIssuer_;
        private System.Windows.Forms.ColumnHeader clhSerial_;
        private System.Windows.Forms.ColumnHeader clhValidDate_;
        #endregion

        #region コンストラクタ
        /// <summary>
        /// Ｓ１Ｃ＿ＯＣ証明書選択画面
        /// </summary>
        /// <param name="doc">署名対象のXML文書</param>
        /// <param name="attachFile">添付ファイル情報</param>
        public S1CLOCCertCtrl(XmlDocument doc, Hashtable attachFile, string userID)
        {
            // className_ is set before anything else, so every log call, including the one in the
            // catch below, carries the runtime type name.
            className_ = this.GetType().Name;
            string METHOD_NAME = "S1CLOCCertCtrl";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");
            try
            {
                InitializeComponent();
                // The silent and ignore flags are copied once from S1CLOCMainCtrl here, so later
                // changes to those static values do not reach a dialog that is already built.
                isSilentMode_ = S1CLOCMainCtrl.IsSilentMode;
                isIgnoreMode_ = S1CLOCMainCtrl.IsIgnoreMode;
                doc_ = doc;
                attachFile_ = attachFile;
                // The code stays "0" unless an error path overwrites it, so a caller sees "0" both
                // after a signature and after a user cancel, and must tell them apart by
                // DialogResult.
                errorCode_ = SUCCESS_CODE;
                sortOrder_ = new Hashtable();
                userID_ = userID;
            }
            catch (Exception e)
            {
                string ERRORCODE;
                // Any failure while building the form, including one in InitializeComponent,
                // surfaces as S1CLOCException with the general code S1CLM0023E and the settings
                // text of the same name.
                ERRORCODE = "S1CLM0023E";
                S1CLCMLog.error(className_, METHOD_NAME, 1, ERRORCODE, e.ToString());
                throw new S1CLOCException(ERRORCODE, Settings.Default.S1CLM0023E);
            }
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EIXT");
        }

        /// <summary>
        /// Ｓ１ＣＬ＿ＯＣ証明書選択　画面
        /// </summary>
        /// <param name="doc">署名対象のXML文書</param>
        public S1CLOCCertCtrl(XmlDocument doc, string userID)
        {
            className_ = this.GetType().Name;
            string METHOD_NAME = "S1CLOCCertCtrl";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");
            try
            {
                InitializeComponent();
                isSilentMode_ = S1CLOCMainCtrl.IsSilentMode;
                isIgnoreMode_ = S1CLOCMainCtrl.IsIgnoreMode;
                // This overload leaves attachFile_ null, which sends signing in showCert and
                // btnSign_Click to the two-argument sign call.
                doc_ = doc;
                errorCode_ = SUCCESS_CODE;
                sortOrder_ = new Hashtable();
                userID_ = userID;
            }
            catch (Exception e)
            {
                string ERRORCODE;
                ERRORCODE = "S1CLM0023E";
                S1CLCMLog.error(className_, METHOD_NAME, 1, ERRORCODE, e.ToString());
                throw new S1CLOCException(ERRORCODE, Settings.Default.S1CLM0023E);
            }
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EIXT");
        }
        #endregion

        #region イベントハンドラ
        /// <summary>
        /// フォームのLoad時の処理を記述します。
        /// </summary>
        private void S1CLOCCertCtrl_Load(System.Object sender, System.EventArgs e)
        {
            string METHOD_NAME = "S1CLOCCertCtrl_Load";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");
            try
            {
                // Can close the form by itself: with one certificate it signs and closes with OK,
                // and in silent mode an empty or multiple result throws to the handlers below.
                showCert();                   	// 証明書リスト取得
            }
            catch (S1CLOCException ex)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 1, ex.Code, ex.Message);
                if (!isSilentMode_)
                {
                    MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, ex.Code, ex.Message), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                // DialogResult is set before Close so the caller of ShowDialog reads Cancel, and
                // then reads the code stored next through ErrorCode.
                DialogResult = DialogResult.Cancel;
                errorCode_ = ex.Code;
                Close();
                return;
            }
            catch (Exception ex)
            {
                string ERRORCODE = "S1CLM0023E";
                S1CLCMLog.error(className_, METHOD_NAME, 2, ERRORCODE, ex.ToString());
                if (!isSilentMode_)
                {
                    MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, ERRORCODE, Settings.Default.S1CLM0023E), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                // In Load, unexpected errors end with Cancel, like every other error path.
                DialogResult = DialogResult.Cancel;
                errorCode_ = ERRORCODE;
                Close();
                return;
            }
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EIXT");
        }

        /// <summary>
        /// [キャンセル]ボタンのClick時の処理を記述します。
        /// </summary>
        private void btnCancel_Click(System.Object sender, System.EventArgs e)
        {
            string METHOD_NAME = "btnCancel_Click";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");
            try
            {
                buttonEnable(false);  			    // ボタン操作不可

                // No marks a user cancel, distinct from the Cancel used by the error paths;
                // errorCode_ keeps its current value, "0" unless an earlier error set it.
                DialogResult = DialogResult.No;         // ダイアログ結果
                Close();                                // ダイアログを閉じる
                // Runs after Close has been requested; Sign comes back only if the list still has
                // rows.
                buttonEnable(true);  			    // ボタン操作可
            }
            catch (S1CLOCException ex)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 1, ex.Code, ex.ToString());
                if (!isSilentMode_)
                {
                    MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, ex.Code, ex.Message), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                DialogResult = DialogResult.Cancel;
                errorCode_ = ex.Code;
                Close();
                return;
            }
            catch (Exception ex)
            {
                string ERRORCODE = "S1CLM0023E";
                S1CLCMLog.error(className_, METHOD_NAME, 2, ERRORCODE, ex.ToString());
                if (!isSilentMode_)
                {
                    MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, ERRORCODE, Settings.Default.S1CLM0023E), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                DialogResult = DialogResult.Cancel;
                errorCode_ = ERRORCODE;
                Close();
                return;
            }
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EIXT");
        }

        /// <summary>
        /// [再表示]ボタンのClick時の処理を記述します。
        /// </summary>
        private void btnRedisp_Click(System.Object sender, System.EventArgs e)
        {
            string METHOD_NAME = "btnRedisp_Click";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");
            try
            {
                buttonEnable(false);    			// ボタン操作不可
                // A reload follows the same rules as Load: if it now finds a single certificate,
                // it signs and closes the dialog with OK, and if it finds none, the list is left
                // empty with Sign disabled.
                showCert();                   		// 証明書リスト取得
                // Because buttonEnable also checks the row count, an empty reload keeps Sign off:
                // 0 rows gives true && false, so only Cancel and Redisplay are enabled again.
                buttonEnable(true);  			    // ボタン操作可
            }
            catch (S1CLOCException ex)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 1, ex.Code, ex.Message);
                if (!isSilentMode_)
                {
                    MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, ex.Code, ex.Message), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                DialogResult = DialogResult.Cancel;
                errorCode_ = ex.Code;
                Close();
                return;
            }
            catch (Exception ex)
            {
                string ERRORCODE = "S1CLM0023E";
                S1CLCMLog.error(className_, METHOD_NAME, 2, ERRORCODE, ex.ToString());
                if (!isSilentMode_)
                {
                    MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, ERRORCODE, Settings.Default.S1CLM0023E), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                DialogResult = DialogResult.Cancel;
                errorCode_ = ERRORCODE;
                Close();
                return;
            }
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EIXT");
        }

        /// <summary>
        /// [署名]ボタンのClick時の処理を記述します。
        /// </summary>
        private void btnSign_Click(System.Object sender, System.EventArgs e)
        {
            string METHOD_NAME = System.Reflection.MethodBase.GetCurrentMethod().Name;
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");
            try
            {
                buttonEnable(false);   			// ボタン操作不可
                // MultiSelect is false, so at most one row is selected and index 0 is that row;
                // showCert selects the first row after filling the list.
                S1CLOCListViewItem selectedItem = (S1CLOCListViewItem)lsvCertList_.SelectedItems[0];
                // The key is the row's position in the certificate list as loaded, not its
                // position on screen, so it still finds the right entry in certs_ after any column
                // sort.
                string key = selectedItem.Key;
                ListViewItem.ListViewSubItemCollection subItems = selectedItem.SubItems;

                S1CLCMLog.trace(className_, METHOD_NAME, 0, "選択した証明書(key )　　　　　　　：" + selectedItem.Key);
                // Sub-item indices follow the values array built in showCert: 0 subject, 1 issuer,
                // 2 serial number, 3 valid date.
                S1CLCMLog.trace(className_, METHOD_NAME, 0, "選択した証明書(シリアル番号)　　　："+subItems[2].Text);
                S1CLCMLog.trace(className_, METHOD_NAME, 0, "選択した証明書(発行者名)　　　　　："+subItems[1].Text);
                S1CLCMLog.trace(className_, METHOD_NAME, 0, "選択した証明書(発行先名)　　　　　："+subItems[0].Text);
                S1CLCMLog.trace(className_, METHOD_NAME, 0, "選択した証明書(有効期限)　　　　　："+subItems[3].Text);


                S1CLOACert usingCert = (S1CLOACert)certs_[key];
                // Logs the stored certificate's own fields next to the displayed text, so the log
                // shows both the row that was picked and the certificate actually used.
                S1CLCMLog.trace(className_, METHOD_NAME, 0, "署名で使用する証明書(シリアル番号)："+usingCert.SerialNumber);
                S1CLCMLog.trace(className_, METHOD_NAME, 0, "署名で使用する証明書(発行者名)　　："+usingCert.Issuer);
                S1CLCMLog.trace(className_, METHOD_NAME, 0, "署名で使用する証明書(発行先名)　　："+usingCert.Subject);
                S1CLCMLog.trace(className_, METHOD_NAME, 0, "署名で使用する証明書(有効期限)　　："+usingCert.ValidDate);

                // A null attachment table, as left by the two-argument constructor, selects the
                // sign overload without attachments.
                if (attachFile_ == null)
                {
                    sign_ = signer_.sign(usingCert, doc_);
                }
                else
                {
                    sign_ = signer_.sign(usingCert, doc_, attachFile_);
                }
                // OK tells the caller that the sign property now holds the signature bytes.
                DialogResult = System.Windows.Forms.DialogResult.OK;
                Close();
                buttonEnable(true);   			// ボタン操作可
            }
            catch (S1CLOAException ex)
            {
                // Errors from the signing layer are reported under the general code S1CLM0023E;
                // their own code and details reach only the log through ToString.
                string ERRORCODE = "S1CLM0023E";
                S1CLCMLog.error(className_, METHOD_NAME, 1, ERRORCODE, ex.ToString());
                if (!isSilentMode_)
                {
                    MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, ERRORCODE, Settings.Default.S1CLM0023E), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                DialogResult = DialogResult.Cancel;
                errorCode_ = ERRORCODE;
                Close();
                return;
            }
            catch (S1CLOCException ex)
            {
                S1CLCMLog.error(className_, METHOD_NAME, 2, ex.Code, ex.Message);
                if (!isSilentMode_)
                {
                    MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, ex.Code, ex.Message), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                DialogResult = DialogResult.Cancel;
                errorCode_ = ex.Code;
                Close();
                return;
            }
            catch (Exception ex)
            {
                string ERRORCODE = "S1CLM0023E";
                S1CLCMLog.error(className_, METHOD_NAME, 3, ERRORCODE, ex.ToString());
                if (!isSilentMode_)
                {
                    MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, ERRORCODE, Settings.Default.S1CLM0023E), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                DialogResult = DialogResult.Cancel;
                errorCode_ = ERRORCODE;
                Close();
                return;
            }
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EIXT");
        }

        /// <summary>
        /// コントロールボックスのXボタン押下のイベント
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            // Win32 system-menu message and its close command, which Windows sends for the
            // title-bar X button and for Alt+F4.
            const int WM_SYSCOMMAND = 0x0112;
            const int SC_CLOSE = 0xF060;

            if (m.Msg == WM_SYSCOMMAND)
            {
                switch (m.WParam.ToInt32())
                {
                    case SC_CLOSE:
                        //Xボタン押下、またはAlt + F4のキー押下
                        className_ = this.GetType().Name;
                        string METHOD_NAME = "WndProc";
                        S1CLCMLog.trace(className_, METHOD_NAME, 0, "Alt+F4 or [X]button pushed.");
                        // Sets No so that closing the window reports the same result as the Cancel
                        // button; errorCode_ is left as it is.
                        this.DialogResult = DialogResult.No;
                        break;
                }
            }

            // Always passed to the base handler, so the close still happens after DialogResult is
            // set.
            base.WndProc(ref m);
        }
        #endregion

        #region メソッド
        /// <summary>
        /// 証明書リストを表示します
        /// </summary>
        private void showCert()
        {
            string METHOD_NAME = System.Reflection.MethodBase.GetCurrentMethod().Name;
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");
            try
            {
                // Created on first use and reused for every reload and by btnSign_Click, which has
                // no signer of its own.
                if (signer_ == null)
                {
                    signer_ = new S1CLOASign();               	// 証明書の署名オブジェクトをインスタンス化
                }

                // The CertCond_Issuer and CertCond_Latest settings, together with the user ID from
                // the constructor, decide which certificates getCertList returns.
                StringCollection issuers = Settings.Default.CertCond_Issuer;
                bool latest = Settings.Default.CertCond_Latest;
                S1CLOACertList certList = signer_.getCertList(issuers, latest, this.userID_);    // 証明書一覧取得
                int certNum = certList.Count;   	                // 証明書数
                // With no certificate, the list is emptied and Sign is disabled; outside silent
                // mode the method only logs and returns, leaving the dialog open for Redisplay or
                // Cancel.
                if (certNum == 0)
                {
                    btnSign.Enabled = false;
                    lsvCertList_.Items.Clear();
                    string ERRORCODE = "S1CLM0021E";                // 署名可能な証明書が存在しなかった場合
                    // The text comes from the setting whose name equals the error code.
                    string message = (string)Settings.Default[ERRORCODE];
                    S1CLCMLog.error(className_, METHOD_NAME, 1, ERRORCODE, message);
                    if (isSilentMode_)
                    {
                        // In silent mode no user can act on an empty list, so the error goes up to
                        // the calling handler, which closes with Cancel and ErrorCode S1CLM0021E.
                        throw new S1CLOCException(ERRORCODE, message);
                    }
                    return;
                }
                else if (certNum == 1)
                {                                                   // 署名可能な証明書が１つの場合
                    // A single certificate is used without asking: it signs at once and the form
                    // closes with OK, so the list is never filled.
                    S1CLCMLog.trace(className_, METHOD_NAME, 0, "署名で使用する証明書(シリアル番号)："+certList[0].SerialNumber);
                    S1CLCMLog.trace(className_, METHOD_NAME, 0, "署名で使用する証明書(発行者名)　　："+certList[0].Issuer);
                    S1CLCMLog.trace(className_, METHOD_NAME, 0, "署名で使用する証明書(発行先名)　　："+certList[0].Subject);
                    S1CLCMLog.trace(className_, METHOD_NAME, 0, "署名で使用する証明書(有効期限)　　："+certList[0].ValidDate);

                    if (attachFile_ == null)
                    {
                        sign_ = signer_.sign(certList[0], doc_);  
                    }
                    else
                    {
                        sign_ = signer_.sign(certList[0], doc_, attachFile_);  
                    }
                    DialogResult = DialogResult.OK;
                    Close();
                }
                else
                {                                                   // 署名可能な証明書が複数の場合
                    // Several certificates need a user's choice, which silent mode cannot give, so
                    // S1CLM0035E is thrown and the calling handler closes with Cancel.
                    if (isSilentMode_)
                    {
                        string ERRORCODE = "S1CLM0035E";                // サイレントモードで起動された場合
                        string message = (string)Settings.Default[ERRORCODE];
                        S1CLCMLog.error(className_, METHOD_NAME, 2, ERRORCODE, message);
                        throw new S1CLOCException(ERRORCODE, message);
                    }

                    btnSign.Enabled = true;                         // [署名]ボタン操作可
                    lsvCertList_.Items.Clear();
                    // Cleared so column directions start fresh; the entry added after filling
                    // means a first click on column 0 switches it to descending.
                    sortOrder_.Clear();
                    // Created once and cleared on later loads, so keys from an earlier list never
                    // stay beside the new ones.
                    if (certs_ == null)
                    {
                        certs_ = new Hashtable();
                    }
                    else
                    {
                        certs_.Clear();
                    }

                    for (int i = 0; i < certNum; i++)
                    {
                        S1CLOACert cert = certList[i];
                        string[] values = { cert.Subject, cert.Issuer, cert.SerialNumber, cert.ValidDate };
                        // Keys are "0", "1", and so on, in getCertList order, and are set before
                        // sorting, which ties each row to its certificate whatever order the rows
                        // are later shown in.
                        string key = i.ToString();
                        S1CLOCListViewItem item = new S1CLOCListViewItem(key, values);
                        lsvCertList_.Items.Add(item);
                        certs_.Add(key, cert);
                    }

                    // Assigning ListViewItemSorter sorts the rows at once, here by subject
                    // ascending; the same direction is stored in sortOrder_ so that ColumnClick
                    // toggles from it.
                    lsvCertList_.ListViewItemSorter = new S1CLOCComparer(0, SortOrder.Ascending);    //発行先順でソート
                    sortOrder_.Add(0, SortOrder.Ascending);

                    // Index 0 is read after sorting, so the selected row is the first subject in
                    // order, which gives btnSign_Click a selection to use.
                    lsvCertList_.Items[0].Selected = true;
                }
            }
            catch (S1CLOAException ex)
            {
                // Signing-layer failures, from getCertList or from the single-certificate sign,
                // are rewrapped under the general code; both that code and the original exception
                // are logged.
                string ERRORCODE = "S1CLM0023E";
                string message = (string)Settings.Default[ERRORCODE];
                S1CLCMLog.error(className_, METHOD_NAME, 3, ERRORCODE, message);
                S1CLCMLog.error(className_, METHOD_NAME, 3, ex.Code, ex.ToString());
                throw new S1CLOCException(ERRORCODE, message);
            }
            catch (S1CLOCException)
            {
                // Passes on S1CLM0021E and S1CLM0035E from above unchanged; without this clause,
                // the general clause below would replace them with S1CLM0023E.
                throw;                                          // Catch したException をそのまま投げる
            }
            catch (Exception ex)
            {
                // Any other failure is logged with its full text and becomes S1CLOCException with
                // the general code, which the event handlers turn into Cancel.
                string ERRORCODE = "S1CLM0023E";
                string message = (string)Settings.Default[ERRORCODE];
                S1CLCMLog.error(className_, METHOD_NAME, 4, ERRORCODE, message);
                S1CLCMLog.error(className_, METHOD_NAME, 4, ERRORCODE, ex.ToString());
                throw new S1CLOCException(ERRORCODE, message);
            }
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EIXT");
        }

        /// <summary>
        /// [キャンセル]ボタン、[再表示]、[署名]ボタンの有効、無効を設定します
        /// </summary>
        /// <param name="enabled">ボタン有効無効値(true：有効、false：無効)</param>
        private void buttonEnable(Boolean enabled)
        {
            string METHOD_NAME = "buttonEnable";
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");
            try
            {
                btnCancel.Enabled = enabled;//[キャンセル]
                btnRedisp.Enabled = enabled;//[再表示]
                // Sign is enabled only when enabled is true and the list has at least one row.
                btnSign.Enabled = enabled && (lsvCertList_.Items.Count != 0);//[署名]
            }
            catch (Exception ex)
            {
                string ERRORCODE;
                ERRORCODE = "S1CLM0023E";
                S1CLCMLog.error(className_, METHOD_NAME, 1, ERRORCODE, ex.ToString());
                // A failure here reaches the calling handler as S1CLM0023E.
                throw new S1CLOCException(ERRORCODE, Settings.Default.S1CLM0023E);
            }
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "EIXT");
        }
        #endregion

        #region プロパティ
        /// <summary>
        /// 署名値
        /// </summary>
        public byte[] sign
        {
            get
            {
                // Null until a sign call in showCert or btnSign_Click succeeds; read it only after
                // the dialog returns OK.
                return sign_;
            }
        }

        /// <summary>
        /// エラーコード
        /// </summary>
        public string ErrorCode
        {
            get
            {
                // "0" after success or a user cancel; after an error path closed the dialog, it
                // holds that path's code, such as S1CLM0021E, S1CLM0023E or S1CLM0035E.
                return errorCode_;
            }
        }

        /// <summary>
        /// サーブレットURL
        /// </summary>
        public string ServletUrl
        {
            set
            {
                // Write-only; the value is shown beside the URL label and fills slot {0} of every
                // error message built from MESSAGE.
                this.labUrlStr_.Text = value;
            }
        }
        #endregion

        /// <summary>
        /// リストビューのカラムクリック時に呼ばれる処理を定義します
        /// </summary>
        /// <param name="sender">イベントソース</param>
        /// <param name="e">イベントデータ</param>
        private void ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
        {
            string METHOD_NAME = System.Reflection.MethodBase.GetCurrentMethod().Name;
            S1CLCMLog.trace(className_, METHOD_NAME, 0, "ENTER");
            try
            {
                int column = e.Column;
                // sortOrder_ holds the last direction used for each clicked column, keyed by
                // column index; a column not yet clicked starts ascending.
                if (sortOrder_.ContainsKey(column))
                {
                    SortOrder order = (SortOrder)sortOrder_[column];
                    // Example: after load, sortOrder_ is {0: Ascending}. Clicking column 0 sorts
                    // descending. Clicking column 2 adds {2: Ascending}. Clicking column 0 again
                    // flips its stored Descending back to Ascending.
                    if (order == SortOrder.Ascending)
                    {
                        order = SortOrder.Descending;
                    }
                    else
                    {
                        order = SortOrder.Ascending;
                    }
                    lsvCertList_.ListViewItemSorter = new S1CLOCComparer(column, order);
                    // Remove comes before Add because Hashtable.Add throws when the key is already
                    // present.
                    sortOrder_.Remove(column);
                    sortOrder_.Add(column, order);
                }
                else
                {
                    lsvCertList_.ListViewItemSorter = new S1CLOCComparer(column, SortOrder.Ascending);
                    sortOrder_.Add(column, SortOrder.Ascending);
                }
            }
            catch (Exception ex)
            {
                string ERRORCODE;
                ERRORCODE = "S1CLM0023E";
                S1CLCMLog.error(className_, METHOD_NAME, 1, ERRORCODE, ex.ToString());
                if (!isSilentMode_)
                {
                    MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, ERRORCODE, Settings.Default.S1CLM0023E), Settings.Default.ErrorCtrl_Msg, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                // Even a failed sort ends the dialog with Cancel and the general code.
                DialogResult = DialogResult.Cancel;
                errorCode_ = ERRORCODE;
                Close();
                return;
            }
            finally
            {
                // The finally block logs EXIT on every path, including the error return above.
                S1CLCMLog.trace(className_, METHOD_NAME, 0, "EXIT");
            }
        }

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true</param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container only on an explicit dispose, then lets the base form
            // release its own resources.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。
        /// </summary>
        private void InitializeComponent()
        {
            this.labUrlStr_ = new System.Windows.Forms.Label();
            this.labUrl_ = new System.Windows.Forms.Label();
            this.lsvCertList_ = new System.Windows.Forms.ListView();
            this.clhSubject_ = new System.Windows.Forms.ColumnHeader();
            this.clhIssuer_ = new System.Windows.Forms.ColumnHeader();
            this.clhSerial_ = new System.Windows.Forms.ColumnHeader();
            this.clhValidDate_ = new System.Windows.Forms.ColumnHeader();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnRedisp = new System.Windows.Forms.Button();
            this.btnSign = new System.Windows.Forms.Button();
            this.labMsg_ = new System.Windows.Forms.Label();
            this.SuspendLayout();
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
            // lsvCertList_
            // 
            this.lsvCertList_.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.clhSubject_,
            this.clhIssuer_,
            this.clhSerial_,
            this.clhValidDate_});
            this.lsvCertList_.FullRowSelect = true;
            this.lsvCertList_.GridLines = true;
            this.lsvCertList_.Location = new System.Drawing.Point(14, 84);
            this.lsvCertList_.MultiSelect = false;
            this.lsvCertList_.Name = "lsvCertList_";
            this.lsvCertList_.Size = new System.Drawing.Size(423, 136);
            this.lsvCertList_.TabIndex = 4;
            this.lsvCertList_.UseCompatibleStateImageBehavior = false;
            this.lsvCertList_.View = System.Windows.Forms.View.Details;
            this.lsvCertList_.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.ColumnClick);
            // 
            // clhSubject_
            // 
            this.clhSubject_.Text = "発行先";
            this.clhSubject_.Width = 115;
            // 
            // clhIssuer_
            // 
            this.clhIssuer_.Text = "発行者";
            this.clhIssuer_.Width = 115;
            // 
            // clhSerial_
            // 
            this.clhSerial_.Text = "ｼﾘｱﾙ番号";
            this.clhSerial_.Width = 70;
            // 
            // clhValidDate_
            // 
            this.clhValidDate_.Text = "有効期限";
            this.clhValidDate_.Width = 115;
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(14, 226);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "キャンセル";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnRedisp
            // 
            this.btnRedisp.Location = new System.Drawing.Point(281, 226);
            this.btnRedisp.Name = "btnRedisp";
            this.btnRedisp.Size = new System.Drawing.Size(75, 23);
            this.btnRedisp.TabIndex = 6;
            this.btnRedisp.Text = "再表示";
            this.btnRedisp.UseVisualStyleBackColor = true;
            this.btnRedisp.Click += new System.EventHandler(this.btnRedisp_Click);
            // 
            // btnSign
            // 
            this.btnSign.Location = new System.Drawing.Point(362, 226);
            this.btnSign.Name = "btnSign";
            this.btnSign.Size = new System.Drawing.Size(75, 23);
            this.btnSign.TabIndex = 7;
            this.btnSign.Text = "署名";
            this.btnSign.UseVisualStyleBackColor = true;
            this.btnSign.Click += new System.EventHandler(this.btnSign_Click);
            // 
            // labMsg_
            // 
            this.labMsg_.AutoSize = true;
            this.labMsg_.DataBindings.Add(new System.Windows.Forms.Binding("Text", Settings.Default, "CertCtrl_Msg", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.labMsg_.Location = new System.Drawing.Point(12, 34);
            this.labMsg_.Name = "labMsg_";
            this.labMsg_.Size = new System.Drawing.Size(231, 12);
            this.labMsg_.TabIndex = 3;
            this.labMsg_.Text = Settings.Default.CertCtrl_Msg;
            // 
            // S1CLOCCertCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(450, 268);
            this.Controls.Add(this.lsvCertList_);
            this.Controls.Add(this.btnSign);
            this.Controls.Add(this.btnRedisp);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.labMsg_);
            this.Controls.Add(this.labUrlStr_);
            this.Controls.Add(this.labUrl_);
            this.DataBindings.Add(new System.Windows.Forms.Binding("Text", Settings.Default, "CertCtrl_Title", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.MaximumSize = new System.Drawing.Size(466, 307);
            this.MinimumSize = new System.Drawing.Size(466, 307);
            this.Name = "S1CLOCCertCtrl";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = Settings.Default.CertCtrl_Title;
            this.Load += new System.EventHandler(this.S1CLOCCertCtrl_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }

    /// <summary>
    /// リストビューのソート処理を行うクラスです
    /// </summary>
    internal class S1CLOCComparer : System.Collections.IComparer
    {
        /// <summary>ソート対象のカラム</summary>
        private int column_;
        /// <summary>ソート方向</summary>
        private SortOrder order_;

        /// <summary>
        /// S1CLOCComparerクラスの新しいインスタンスを初期化
        /// </summary>
        /// <param name="column">ソート対象のカラム</param>
        public S1CLOCComparer(int column, SortOrder order)
        {
            // Fixed at construction; ColumnClick builds a new comparer for each change of column
            // or direction.
            column_ = column;
            order_ = order;
        }

        /// <summary>
        /// ６＿ＯＬＥ＿リストビュアイテム比較
        /// </summary>
        /// <param name="x">比較するオブジェクト</param>
        /// <param name="y">比較するオブジェクト</param>
        /// <returns>比較した結果</returns>
        public int Compare(object x, object y)
        {
            // Compares the sub-item text with culture-sensitive string.Compare, so serial numbers
            // and dates sort as text: "10" comes before "9" because '1' sorts before '9'.
            int result = string.Compare(((ListViewItem)x).SubItems[column_].Text, ((ListViewItem)y).SubItems[column_].Text);
            if (order_ == SortOrder.Descending)
            {
                // Negating the result reverses the order for Descending; any other SortOrder value
                // sorts ascending.
                result = -result;
            }
            return result;
        }
    }
}
