/*
 * Runs a dialog that asks a servlet for an arrive confirmation, shows the returned page in a
 * WebView2, and hands the outcome back through DialogResult, ErrorCode, ErrorMessage and
 * ToutatsuBangou. The constructor builds the controls and starts loading tempUrl_ in the WebView2.
 * The servlet URL, session ID, cookies, proxy and Skip are set through properties before a request
 * is made. The request is sent by the button handler when the form is shown, or by
 * withoutShowDialog with no user interaction. Both paths decode the Base64 page from the response
 * into a temp HTML file and navigate to it. Once the button reads END_BUTTON, its next press
 * closes with OK, and closing with × reports OK instead of No.
 */
using System;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using System.Net;
using Microsoft.Web.WebView2.Core;

namespace com.pelvitia.mc.s1.cl
{
    /// <summary>
    /// 送達確認情報取得要求画面クラス
    /// 
    /// ClassName  : S1CLOCArriveConfirmCtrl
    /// 
    /// Notes      : 
    /// </summary>
    /// 
    public partial class S1CLOCArriveConfirmCtrl : System.Windows.Forms.Form
    {
        /// <summary>
        /// Kind code from the constructor or CooperationKind; "04" and "06" start in end mode,
        /// while Skip acts only on "01" to "03". Equals is called on it, so it must not be null.
        /// </summary>
        private string cooperationKind_;
        /// <summary>
        /// Empty after construction; afterwards holds the response's errorCode on success, the
        /// result code on warning or error, or a message code on failure. Callers read it through
        /// ErrorCode.
        /// </summary>
        private string errorCode_;
        /// <summary>
        /// Set only when the warning branch ends with No or the error branch runs; every other path
        /// leaves it unchanged.
        /// </summary>
        protected string errorMessage_;
        /// <summary>
        /// Filled from the response's toutatuBangou only on the success path, otherwise it stays
        /// empty.
        /// </summary>
        private string toutatsuBangou_;
        /// <summary>
        /// Path of the decoded response page, set just after the file is written; FormClosed
        /// deletes the file only when this is not null.
        /// </summary>
        private string tempHtmlPath_;
        /// <summary>
        /// Pause in milliseconds passed to Thread.Sleep before navigating to the freshly written
        /// page.
        /// </summary>
        private const int WAIT_TIME = 100;
        private const string END_BUTTON = "終了";
        private const string SUCCESS_CODE = "1000";    //正常終了コード
        private const string HTML_FILE = "ArriveConfirm.html";
        private const string TEMP = "TEMP";
        /// <summary>
        /// Placeholders are filled in order with the shown URL, the result or message code, and the
        /// message text.
        /// </summary>
        private const string MESSAGE = "URL　{0}\n\nコード：{1}\n\n{2}";
        private const string RES_SAVEFILE_FILTER = @"HTMLファイル(*.htm;*.html)|*.html;*.htm|テキストファイル(*.txt)|*.txt";
        private const string SAVE_FILE_DIALOG_NAME = @"HTML ドキュメントの保存";
        private const string SEND_HTML_FILE = "SendConfirmResponse";
        private const string ARRIVE_HTML_FILE = "ArriveConfirm";

        /// <summary>
        /// クラス名
        /// </summary>
        String className_;

        /// <summary>
        /// Result-code suffixes matched with EndsWith; W is tested first, then E or S, and any
        /// other ending is taken as success.
        /// </summary>
        private const string ERROR_CODE = "E";
        private const string WARN_CODE = "W";
        private const string SERVER_ERROR_CODE = "S";
        /// <summary>
        /// Written by the ServletUrl setter, which also copies it into labUrlStr_.
        /// </summary>
        private string servletUrl_;
        private string sessionId_;
        private System.Net.WebProxy proxy_;
        /// <summary>
        /// Passed into each request and replaced by the request's collection whenever that is not
        /// null afterward, so later requests carry the updated cookies.
        /// </summary>
        private System.Net.CookieCollection cookieCollection_;

        /// <summary>
        /// silentモードフラグ
        /// </summary>
        private bool isSilentMode_;

        /// <summary>
        /// ignoreModeモードフラグ
        /// </summary>
        protected bool isIgnoreMode_;

        /// <summary>
        /// 一時ファイルパス
        /// </summary>
        private string tempPath_;

        /// <summary>
        /// 一時ファイルのURL
        /// </summary>
        private string tempUrl_;

        #region コンストラクタ
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="cooperationKind">連携種別</param>
        public S1CLOCArriveConfirmCtrl(string cooperationKind, string TempPath, string TempUrl)
        {
            //クラス名プロパティをセットする
            className_ = this.GetType().Name;

            //メソッド名
            String EXCEPTION_METHOD_NAME = "S1CLOCArriveConfirmCtrl";

            // On success the constructor logs entry and exit; on failure it logs the error and
            // throws S1CLOCException, so no exit trace is written.
            S1CLCMLog.trace(className_, EXCEPTION_METHOD_NAME, 0, "ENTER");
            try
            {
                // Assigned before InitializeAsync starts, because that method reads tempUrl_ once
                // the WebView2 core is ready.
                tempUrl_ = TempUrl;
                InitializeComponent();
                // InitializeAsync is async void and gives control back at its first await. The
                // constructor therefore finishes before the WebView2 core exists, and a failure
                // inside it is logged there and never reaches the catch blocks below.
                InitializeAsync();
                // The mode flags are copied once here, so later changes to S1CLOCMainCtrl have no
                // effect on this instance; only withoutShowDialog reads them.
                isSilentMode_ = S1CLOCMainCtrl.IsSilentMode;
                isIgnoreMode_ = S1CLOCMainCtrl.IsIgnoreMode;
                tempPath_ = TempPath;
                cooperationKind_ = cooperationKind;
                // For these two kinds the button starts as the end button, so the first press
                // closes with OK and no request is made.
                if (cooperationKind_.Equals("04") || cooperationKind_.Equals("06"))
                {
                    btnOK_.Text = END_BUTTON;
                }
                // 送達確認レスポンスからエラーなく、画面情報を受け取った場合に
                // 空以外が入力される。
                errorCode_ = "";
                // Reset here so ToutatsuBangou returns an empty string, not null, when no
                // confirmation succeeds.
                toutatsuBangou_ = "";
                // Places the button at the bottom right, using webResult_.Left as the margin. For
                // a client area of 800 by 686, a 75 by 23 button and a left of 12, it lands at
                // (800-75-12, 686-23-12) = (713, 651).
                btnOK_.Location = new System.Drawing.Point(this.ClientSize.Width - btnOK_.Width - webResult_.Left
                                                            , this.ClientSize.Height - btnOK_.Height - webResult_.Left);
                // Stretches the web view to the same margins and ends it one margin above the
                // button. With the numbers above it gets width 800-12-12 = 776 and height
                // 651-34-12 = 605.
                webResult_.Size = new System.Drawing.Size(this.ClientSize.Width - webResult_.Left - webResult_.Left
                                                            , btnOK_.Top - webResult_.Top - webResult_.Left);
                // Starts with the button enabled; the request paths disable it while a request is
                // in flight.
                buttonEnable(true);
            }
            catch (S1CLOCException)
            {
                // An S1CLOCException from buttonEnable is rethrown unchanged, so its code is not
                // replaced by S1CLM0992E below.
                throw;
            }
            catch (Exception e)
            {
                // Any other failure is logged with its full text and turned into S1CLOCException
                // carrying the S1CLM0992E message read from Settings.
                string messageCode = "S1CLM0992E";
                string errorMessage = (string)global::com.pelvitia.mc.s1.cl.Properties.Settings.Default[messageCode];
                S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 1, messageCode, e.ToString());
                throw new S1CLOCException(messageCode, errorMessage);
            }
            S1CLCMLog.trace(className_, EXCEPTION_METHOD_NAME, 0, "EIXT");
        }
        /// <summary>
        /// WebView2 の初期化
        /// </summary>
        private async void InitializeAsync()
        {
            //メソッド名
            string methodName = "InitializeAsync";
            try
            {
                // Builds a user data folder from ApplicationData, the product name and a "kaigo"
                // subfolder, so the browser profile is kept per product.
                string WebView2TemporaryFolder = System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), System.Windows.Forms.Application.ProductName);
                WebView2TemporaryFolder = System.IO.Path.Combine(WebView2TemporaryFolder, "kaigo");
                // Creates the environment with the default runtime (null path) and the folder
                // above, then attaches it to webResult_; the core exists only after both awaits
                // finish.
                var environment = await CoreWebView2Environment.CreateAsync(null, WebView2TemporaryFolder);
                await this.webResult_.EnsureCoreWebView2Async(environment);
                S1CLCMLog.trace(className_, methodName, 0, "EnsureCoreWebView2Async done");

                // Hooks download handling only after the core exists, since CoreWebView2 is used
                // to subscribe.
                this.webResult_.CoreWebView2.DownloadStarting += new System.EventHandler<Microsoft.Web.WebView2.Core.CoreWebView2DownloadStartingEventArgs>(this.CoreWebView2_DownloadStarting);
                // Starts loading the initial page only once the core is ready.
                this.webResult_.Source = new System.Uri(tempUrl_);
            }
            catch (Exception e)
            {
                // No exception leaves this async void method; a failure is logged and left in
                // errorCode_ under S1CLM0902E for callers to read.
                string messageCode = "S1CLM0902E";
                S1CLCMLog.error(className_, methodName, 1, messageCode, e.ToString());
                errorCode_ = messageCode;
            }
        }

        //HTML のダウンロードの場合
        private void CoreWebView2_DownloadStarting(object sender, CoreWebView2DownloadStartingEventArgs e)
        {
            //メソッド名
            String methodName = "CoreWebView2_DownloadStarting";
            S1CLCMLog.trace(className_, methodName, 0, "ENTER");

            // Lets the user pick where a page download is saved instead of the browser's default
            // location.
            SaveFileDialog sfd = new SaveFileDialog();
            sfd.Title = SAVE_FILE_DIALOG_NAME;
            // Starts from the file name the browser proposed. A name containing
            // SendConfirmResponse is checked first, so a name such as
            // "SendConfirmResponse(1).html" becomes "SendConfirmResponse.htm".
            sfd.FileName = Path.GetFileName(e.DownloadOperation.ResultFilePath);
            if (sfd.FileName.IndexOf(SEND_HTML_FILE) != -1)
            {
                sfd.FileName = SEND_HTML_FILE + ".htm";
            }
            else if (sfd.FileName.IndexOf(ARRIVE_HTML_FILE) != -1)
            {
                sfd.FileName = ARRIVE_HTML_FILE + ".htm";
            }
            sfd.Filter = RES_SAVEFILE_FILTER;
            // The dialog is modal, so the download waits here until the user chooses OK or Cancel.
            if (sfd.ShowDialog() == DialogResult.OK)
            {
                e.ResultFilePath = sfd.FileName;
                S1CLCMLog.trace(className_, methodName, 0, "SaveFileDialog returned OK.");
            }
            else
            {
                // Cancelling the dialog cancels the download itself; the proposed path is not
                // used.
                e.Cancel = true;
                S1CLCMLog.trace(className_, methodName, 0, "SaveFileDialog returned Cancel.");
            }
            S1CLCMLog.trace(className_, methodName, 0, "EIXT");
        }

        /// <summary>
        /// フォームクローズイベント。
        /// 一時HTMLファイルを削除する。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void S1CLOCArriveConfirmCtrl_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
        {
            //メソッド名
            String EXCEPTION_METHOD_NAME = "S1CLOCArriveConfirmCtrl_FormClosed";
            S1CLCMLog.trace(className_, EXCEPTION_METHOD_NAME, 0, "ENTER");
            try
            {
                // Null means no response page was ever written, so nothing is deleted.
                if (tempHtmlPath_ != null)
                {
                    File.Delete(tempHtmlPath_);
                }

            }
            catch (Exception e1)
            {
                // A failed delete is only logged, so closing the form is never blocked.
                string messageCode = "S1CLM0992E";
                S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 1, messageCode, e1.Message);
            }
            S1CLCMLog.trace(className_, EXCEPTION_METHOD_NAME, 0, "EIXT");
        }

        /// <summary>
        /// 確認ボタン押下時
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnOK__Click(System.Object sender, System.EventArgs e)
        {
            /// メソッド名
            string EXCEPTION_METHOD_NAME = "btnOK__Click";
            S1CLCMLog.trace(className_, EXCEPTION_METHOD_NAME, 0, "ENTER");
            try
            {
                // The button text doubles as state: before a receipt is shown a press sends the
                // request, afterwards it only closes.
                if (!btnOK_.Text.Equals(END_BUTTON))
                {
                    //設定ファイルから送達確認を呼出す
                    S1CLOAArriveConfirmReq arriveConfirmApi = null;
                    S1CLOAResponseData arriveConfirmRet = null;
                    //送達確認ボタンを無効にする
                    buttonEnable(false);
                    // Creates a fresh request per press, loaded with the timeout from Settings and
                    // the servlet URL, proxy, session ID and cookies set on this form.
                    arriveConfirmApi = new S1CLOAArriveConfirmReq();

                    //送達確認のURLをセットする
                    arriveConfirmApi.TimeOut = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.WebRequest_TimeOut;
                    arriveConfirmApi.ServletURL = servletUrl_;
                    arriveConfirmApi.Proxy = proxy_;
                    arriveConfirmApi.SessionID = sessionId_;
                    arriveConfirmApi.CookieCollection = cookieCollection_;
                    //送達確認を行う
                    arriveConfirmRet = arriveConfirmApi.request();
                    // A null collection after the request keeps the cookies already held.
                    if (arriveConfirmApi.CookieCollection != null)
                    {
                        cookieCollection_ = arriveConfirmApi.CookieCollection;
                    }

                    // A warning lets the user choose: Yes re-enables the button and keeps the
                    // dialog open so the request can be sent again, No closes with DialogResult.No
                    // and records code and message.
                    if (arriveConfirmRet.kekkaCode.EndsWith(WARN_CODE))
                    {
                        S1CLCMLog.warn(className_, EXCEPTION_METHOD_NAME, 1, arriveConfirmRet.kekkaCode, (string)arriveConfirmRet.shousaiJouhou["message"]);
                        if (MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, arriveConfirmRet.kekkaCode, arriveConfirmRet.shousaiJouhou["message"])
                                        , global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ErrorCtrl_Msg
                                        , MessageBoxButtons.YesNo
                                        , MessageBoxIcon.Warning) == DialogResult.No)
                        {
                            // DialogResult is set before Close so the closing × handling in
                            // WndProc leaves it unchanged.
                            this.DialogResult = DialogResult.No;
                            errorCode_ = arriveConfirmRet.kekkaCode;
                            errorMessage_ = (string)arriveConfirmRet.shousaiJouhou["message"];
                            this.Close();
                        }
                        // Reached on both answers; after No the form is already closing.
                        buttonEnable(true);
                        return;
                    }
                    else if (arriveConfirmRet.kekkaCode.EndsWith(ERROR_CODE) ||
                             arriveConfirmRet.kekkaCode.EndsWith(SERVER_ERROR_CODE))
                    {
                        // Errors from the server ("E" or "S" suffix) show a message and close the
                        // dialog with Abort, keeping the code and message for ErrorCode and
                        // ErrorMessage.
                        S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 2, arriveConfirmRet.kekkaCode, (string)arriveConfirmRet.shousaiJouhou["message"]);
                        MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, arriveConfirmRet.kekkaCode, arriveConfirmRet.shousaiJouhou["message"])
                                        , global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ErrorCtrl_Msg
                                        , MessageBoxButtons.OK
                                        , MessageBoxIcon.Error);
                        this.DialogResult = DialogResult.Abort;
                        errorCode_ = arriveConfirmRet.kekkaCode;
                        errorMessage_ = (string)arriveConfirmRet.shousaiJouhou["message"];
                        this.Close();
                        buttonEnable(true);
                        return;
                    }
                    else
                    {
                        //受け取ったエラーコードを設定する
                        errorCode_ = arriveConfirmRet.errorCode;
                        S1CLCMLog.trace(className_, EXCEPTION_METHOD_NAME, 0, "エラーコード：" + errorCode_);

                        // Any result code not matched above lands here; for example "1000" ends in
                        // "0" and takes this path.
                        toutatsuBangou_ = arriveConfirmRet.toutatuBangou;
                        S1CLCMLog.trace(className_, EXCEPTION_METHOD_NAME, 0, "到達番号：" + toutatsuBangou_);

                        // gamenHtmlをBase64デコードして得たファイルを
                        // Webページ表示場所にHTMLファイルとして保存する
                        string gamenHtmlPath = Path.Combine(tempPath_, HTML_FILE);
                        // The response's gamenHtml entry is Base64-decoded and written over
                        // ArriveConfirm.html in tempPath_; invalid Base64 throws and ends up in
                        // the generic catch below.
                        byte[] arriveHtml = Convert.FromBase64String((string)arriveConfirmRet.shousaiJouhou["gamenHtml"]);
                        File.WriteAllBytes(gamenHtmlPath, arriveHtml);
                        // Recorded only after the write succeeds, so FormClosed deletes only a
                        // file that was written.
                        tempHtmlPath_ = gamenHtmlPath;

                        //起動したフォームを非表示にする(一瞬だけ見せないため)
                        this.Hide();
                        {
                            // Any failure while navigating is turned into S1CLOCException, which
                            // the outer catch shows, then closes the dialog with Cancel.
                            try
                            {
                                //直接ローカルファイルを指定すると、初回読み込み時にだけWebブラウザと
                                //Webビューのプロポーションが異なるため、
                                //最小限の一時停止を入れることで解消している。
                                System.Threading.Thread.Sleep(WAIT_TIME);
                                // Navigates through CoreWebView2, so this relies on
                                // InitializeAsync having completed.
                                this.webResult_.CoreWebView2.Navigate(new Uri(tempHtmlPath_).AbsoluteUri);
                                // 送信ボタンを終了ボタンに変更
                                btnOK_.Text = END_BUTTON;
                                // Switching the text to END_BUTTON means the next press closes
                                // with OK and a × close also reports OK.
                                buttonEnable(true);
                            }
                            catch (Exception ioe)
                            {
                                string messageCode = "S1CLM0992E";
                                String errorMessage = (string)global::com.pelvitia.mc.s1.cl.Properties.Settings.Default[messageCode];
                                S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 3, messageCode, ioe.Message);
                                throw new S1CLOCException(messageCode, errorMessage);
                            }
                            finally
                            {
                                // The form is shown again even when navigation fails, so the error
                                // dialog is not raised over a hidden window.
                                this.Show();
                            }
                        }
                    }
                }
                else
                {
                    //当メソッドの実行に成功したかをダイアログの戻り値で判定する
                    // メソッドに成功、キャンセルされたときはOK、
                    // silentモードで失敗したときはabort
                    this.DialogResult = DialogResult.OK;
                    // The end-mode press closes with OK whether or not a request was ever made, as
                    // for kinds "04" and "06".
                    this.Close();
                }
            }
            catch (S1CLOCException e1)
            {
                // Handles failures from buttonEnable and from navigation: shows the code and
                // message, closes with Cancel and keeps the code in errorCode_.
                S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 4, e1.Code, e1.Message);
                MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, e1.Code, e1.Message)
                                        , global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ErrorCtrl_Msg
                                        , MessageBoxButtons.OK
                                        , MessageBoxIcon.Error);
                this.DialogResult = DialogResult.Cancel;
                errorCode_ = e1.Code;
                this.Close();
            }
            catch (S1CLOAException e2)
            {
                // S1CLOAException comes from the request layer; its own code and message go only
                // to the log, and the user sees S1CLM0015E with the servlet URL.
                S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 5, "S1CLM0015E", (String)global::com.pelvitia.mc.s1.cl.Properties.Settings.Default["S1CLM0015E"]);
                S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 5, e2.Code.ToString(), e2.Message);
                // Uses servletUrl_ in the message rather than the label text.
                MessageBox.Show(string.Format(MESSAGE, servletUrl_, "S1CLM0015E", (String)global::com.pelvitia.mc.s1.cl.Properties.Settings.Default["S1CLM0015E"])
                                        , global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ErrorCtrl_Msg
                                        , MessageBoxButtons.OK
                                        , MessageBoxIcon.Error);
                this.DialogResult = DialogResult.Cancel;
                errorCode_ = "S1CLM0015E";
                this.Close();
                return;
            }
            catch (Exception e3)
            {
                // Any other failure, including a failed Base64 decode or file write, is reported
                // as S1CLM0992E, with the full exception text written only to the log.
                string messageCode = "S1CLM0992E";
                string errorMessage = (string)global::com.pelvitia.mc.s1.cl.Properties.Settings.Default[messageCode];
                S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 6, messageCode, errorMessage);
                S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 6, messageCode, e3.ToString());
                MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, messageCode, errorMessage)
                                        , global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ErrorCtrl_Msg
                                        , MessageBoxButtons.OK
                                        , MessageBoxIcon.Error);
                errorCode_ = messageCode;
                this.DialogResult = DialogResult.Cancel;
                this.Close();
            }
            S1CLCMLog.trace(className_, EXCEPTION_METHOD_NAME, 0, "EIXT");
        }

        /// <summary>
        /// 送達確認ボタンの有効化・無効化
        /// </summary>
        /// <param name="enabled">有効化(true)・無効化(false)</param>
        private void buttonEnable(Boolean enabled)
        {
            //メソッド名
            string EXCEPTION_METHOD_NAME = "buttonEnable";
            S1CLCMLog.trace(className_, EXCEPTION_METHOD_NAME, 0, "ENTER");
            try
            {
                // Failures here are rethrown as S1CLOCException, so callers handle them through
                // their S1CLOCException catch blocks.
                btnOK_.Enabled = enabled;
            }
            catch (Exception ioe)
            {
                string messageCode = "S1CLM0992E";
                String errorMessage = (string)global::com.pelvitia.mc.s1.cl.Properties.Settings.Default[messageCode];
                S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 1, messageCode, ioe.ToString());
                throw new S1CLOCException(messageCode, errorMessage);
            }
            S1CLCMLog.trace(className_, EXCEPTION_METHOD_NAME, 0, "EIXT");
        }

        /// <summary>
        /// 連携種別を設定する。
        /// </summary>
        public string CooperationKind
        {
            set
            {
                // Write-only; the new value is used by later checks in Skip and does not change
                // the button text by itself.
                cooperationKind_ = value;
            }
        }


        /// <summary>
        /// 表示するURLを設定する。
        /// </summary>
        public string Url
        {
            // Navigates through CoreWebView2, which exists only after InitializeAsync completes.
            set
            {
                //指定されたURLをWebビューに表示する
                this.webResult_.CoreWebView2.Navigate(value);
            }
        }

        /// <summary>
        /// エラーコード
        /// </summary>
        public string ErrorCode
        {
            get
            {
                // Valid whenever the dialog has finished; see errorCode_ for what each path leaves
                // here.
                return errorCode_;
            }
        }

        /// <summary>
        /// エラーメッセージ
        /// </summary>
        public string ErrorMessage
        {
            get
            {
                // Null unless a warning ended with No or an error result was returned.
                return errorMessage_;
            }
        }

        public string ServletUrl
        {
            set
            {
                // The label shows the servlet URL, and that text is what the warning and error
                // messages report as the URL.
                servletUrl_ = value;
                labUrlStr_.Text = servletUrl_;
            }
        }

        public Boolean Skip
        {
            set
            {
                // Only kinds "01" to "03" can be skipped; true puts the button into end mode so
                // the next press closes with OK, and false never switches end mode off.
                if (cooperationKind_.Equals("01")
                    || cooperationKind_.Equals("02")
                    || cooperationKind_.Equals("03"))
                {
                    if (value)
                    {
                        btnOK_.Text = END_BUTTON;
                    }
                }
            }
        }

        /// <summary>
        /// セッションIDを取得・設定する
        /// </summary>
        public string SessionID
        {
            // Passed unchanged into each request.
            get { return sessionId_; }
            set { sessionId_ = value; }
        }

        /// <summary>
        /// CookieCollectionを取得・設定する
        /// </summary>
        public CookieCollection CookieCollection
        {
            // Read after a request to pick up any cookies the request replaced.
            get { return cookieCollection_; }
            set { cookieCollection_ = value; }
        }

        /// <summary>
        /// プロキシを設定する
        /// </summary>
        public System.Net.WebProxy Proxy
        {
            // Write-only; passed into each request.
            set { proxy_ = value; }
        }

        /// <summary>
        /// 到達番号
        /// </summary>
        public string ToutatsuBangou
        {
            get
            {
                // Empty unless the last request took the success path.
                return toutatsuBangou_;
            }
        }

        /// <summary>
        /// × ボタンによって終了されたかを判定する。
        /// </summary>
        /// <param name="m"></param>
        protected override void WndProc(ref Message m)
        {
            //×ボタン操作時にDialogResultにNoを設定する
            if (m.Msg == 274 || m.Msg == 0x10)
            {
                // The close result depends on the button text. Before a receipt is shown, closing
                // with × reports No; afterwards it reports OK. It is set ahead of base.WndProc so
                // the value is already in place when the window closes. Under Mono × sends only
                // WM_CLOSE (0x10), which is told from a Close() in code by the unset DialogResult.
                if (m.Msg == 274 ? m.WParam.ToInt32() == 61536 : this.DialogResult == DialogResult.None)
                {
                    // Decided by the button text at the moment of closing, so a form closed after
                    // a receipt was shown counts as OK.
                    if (!btnOK_.Text.Equals(END_BUTTON))
                    {
                        this.DialogResult = DialogResult.No;
                    }
                    else
                    {
                        this.DialogResult = DialogResult.OK;
                    }
                }
            }
            // Always forwarded, so the close still takes place after DialogResult is set.
            base.WndProc(ref m);
        }

        /// <summary>
        /// ダイアログを表示することなく送達確認を行いたい場合に使用する。
        /// </summary>
        public DialogResult withoutShowDialog()
        {
            //メソッド名
            string EXCEPTION_METHOD_NAME = "withoutShowDialog";
            // Runs the same request as the button press without needing a click. Message boxes are
            // skipped in silent mode, and the return value is the DialogResult left by whichever
            // path ran.
            S1CLCMLog.trace(className_, EXCEPTION_METHOD_NAME, 0, "ENTER");
            try
            {
                // If the form is already in end mode, for example for kinds "04" or "06" or after
                // Skip(true), no request is made and OK is returned.
                if (!btnOK_.Text.Equals(END_BUTTON))
                {
                    //設定ファイルから送達確認を呼出す
                    S1CLOAArriveConfirmReq arriveConfirmApi = null;
                    S1CLOAResponseData arriveConfirmRet = null;
                    //送達確認ボタンを無効にする
                    buttonEnable(false);
                    arriveConfirmApi = new S1CLOAArriveConfirmReq();

                    //送達確認クラスへURLを渡す
                    arriveConfirmApi.TimeOut = global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.WebRequest_TimeOut;
                    arriveConfirmApi.ServletURL = servletUrl_;
                    arriveConfirmApi.Proxy = proxy_;
                    arriveConfirmApi.SessionID = sessionId_;
                    arriveConfirmApi.CookieCollection = cookieCollection_;

                    //送達確認を行う
                    arriveConfirmRet = arriveConfirmApi.request();

                    // Keeps updated cookies for later requests, as in the button handler.
                    if (arriveConfirmApi.CookieCollection != null)
                    {
                        cookieCollection_ = arriveConfirmApi.CookieCollection;
                    }

                    if (arriveConfirmRet.kekkaCode.EndsWith(WARN_CODE))
                    {
                        S1CLCMLog.warn(className_, EXCEPTION_METHOD_NAME, 1, arriveConfirmRet.kekkaCode, (string)arriveConfirmRet.shousaiJouhou["message"]);
                        // Silent mode: No by default, Yes when ignore mode is on. Outside silent
                        // mode the user's answer replaces both, so ignore mode has no effect
                        // there.
                        DialogResult exChoice = DialogResult.No;
                        if (isIgnoreMode_)
                        {
                            exChoice = DialogResult.Yes;
                        }
                        if (!isSilentMode_)
                        {
                            exChoice = MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, arriveConfirmRet.kekkaCode, arriveConfirmRet.shousaiJouhou["message"])
                                        , global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ErrorCtrl_Msg
                                        , MessageBoxButtons.YesNo
                                        , MessageBoxIcon.Warning);
                        }
                        // No stops here with the warning code and message kept; Yes falls through
                        // to the success path below instead of waiting for another press.
                        if (exChoice == DialogResult.No)
                        {
                            errorCode_ = arriveConfirmRet.kekkaCode;
                            errorMessage_ = (string)arriveConfirmRet.shousaiJouhou["message"];
                            this.DialogResult = DialogResult.No;
                            this.Close();
                            return this.DialogResult;
                        }
                        buttonEnable(true);
                        // Temporary; the success path below replaces it with OK once the page is
                        // shown.
                        this.DialogResult = DialogResult.Yes;
                    }
                    else if (arriveConfirmRet.kekkaCode.EndsWith(ERROR_CODE) ||
                             arriveConfirmRet.kekkaCode.EndsWith(SERVER_ERROR_CODE))
                    {
                        S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 2, arriveConfirmRet.kekkaCode, (string)arriveConfirmRet.shousaiJouhou["message"]);
                        // In silent mode the error is only logged; Abort is returned either way.
                        if (!isSilentMode_)
                        {
                            MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, arriveConfirmRet.kekkaCode, arriveConfirmRet.shousaiJouhou["message"])
                                        , global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ErrorCtrl_Msg
                                        , MessageBoxButtons.OK
                                        , MessageBoxIcon.Error);
                        }
                        // Abort tells the caller the server answered with an error, as opposed to
                        // Cancel for an exception here.
                        this.DialogResult = DialogResult.Abort;
                        errorCode_ = arriveConfirmRet.kekkaCode;
                        errorMessage_ = (string)arriveConfirmRet.shousaiJouhou["message"];
                        this.Close();
                        buttonEnable(true);
                        return this.DialogResult;
                    }

                    //受け取ったエラーコードを設定する
                    errorCode_ = arriveConfirmRet.errorCode;
                    S1CLCMLog.trace(className_, EXCEPTION_METHOD_NAME, 0, "エラーコード：" + errorCode_);

                    toutatsuBangou_ = arriveConfirmRet.toutatuBangou;
                    S1CLCMLog.trace(className_, EXCEPTION_METHOD_NAME, 0, "到達番号：" + toutatsuBangou_);

                    // gamenHtmlをBase64デコードして得たファイルを
                    // Webページ表示場所にHTMLファイルとして保存する
                    string gamenHtmlPath = Path.Combine(tempPath_, HTML_FILE);
                    // Same decode and write as the button path; a failure here is caught by the
                    // generic catch and returns Cancel.
                    byte[] arriveHtml = Convert.FromBase64String((string)arriveConfirmRet.shousaiJouhou["gamenHtml"]);
                    File.WriteAllBytes(gamenHtmlPath, arriveHtml);
                    tempHtmlPath_ = gamenHtmlPath;

                    //起動したフォームを非表示にする(一瞬だけ見せないため)
                    this.Hide();
                    {
                        try
                        {
                            //直接ローカルファイルを指定すると、初回読み込み時にだけWebブラウザと
                            //Webビューのプロポーションが異なるため、
                            //最小限の一時停止を入れることで解消している。
                            System.Threading.Thread.Sleep(WAIT_TIME);
                            // Navigates by setting Source rather than calling Navigate.
                            this.webResult_.Source = new Uri(tempHtmlPath_);
                            // 送信ボタンを終了ボタンに変更
                            btnOK_.Text = END_BUTTON;
                            buttonEnable(true);
                            // The dialog result is set and the form closed right after navigation
                            // starts, so the receipt is not left open for the user.
                            this.DialogResult = DialogResult.OK;
                            this.Close();
                            // The temp page is removed before returning, so no decoded response
                            // file stays in tempPath_ after this method.
                            if (tempHtmlPath_ != null)
                            {
                                File.Delete(tempHtmlPath_);
                            }
                        }
                        catch (Exception ioe)
                        {
                            // Turned into S1CLOCException, which the catch below reports,
                            // returning Cancel.
                            string messageCode = "S1CLM0992E";
                            String errorMessage = (string)global::com.pelvitia.mc.s1.cl.Properties.Settings.Default[messageCode];
                            S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 3, messageCode, ioe.ToString());
                            throw new S1CLOCException(messageCode, errorMessage);
                        }
                    }
                }
                else
                {
                    //当メソッドの実行に成功したかをダイアログの戻り値で判定する
                    // メソッドに成功、キャンセルされたときはOK、
                    // silentモードで失敗したときはabort
                    this.DialogResult = DialogResult.OK;
                    this.Close();
                }
            }
            catch (S1CLOCException e1)
            {
                S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 4, e1.Code, e1.Message);
                // Every catch block follows the same rule: log always, show a message box only
                // outside silent mode, and return Cancel.
                if (!isSilentMode_)
                {
                    MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, e1.Code, e1.Message)
                                        , global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ErrorCtrl_Msg
                                        , MessageBoxButtons.OK
                                        , MessageBoxIcon.Error);
                }
                this.DialogResult = DialogResult.Cancel;
                errorCode_ = e1.Code;
                this.Close();
            }
            catch (S1CLOAException e2)
            {
                // Request-layer failures are reported to the user as S1CLM0015E, with the original
                // code and text written only to the log.
                S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 5, "S1CLM0015E", (string)global::com.pelvitia.mc.s1.cl.Properties.Settings.Default["S1CLM0015E"]);
                S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 5, e2.Code.ToString(), e2.ToString());
                if (!isSilentMode_)
                {
                    System.Windows.Forms.MessageBox.Show(string.Format(MESSAGE, servletUrl_, "S1CLM0015E", global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.S1CLM0015E)
                                                                        , global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ErrorCtrl_Msg
                                                                , System.Windows.Forms.MessageBoxButtons.OK
                                                                , System.Windows.Forms.MessageBoxIcon.Error);
                }
                this.DialogResult = DialogResult.Cancel;
                errorCode_ = "S1CLM0015E";
                this.Close();
            }
            catch (Exception e3)
            {
                // Any other failure is reported as S1CLM0992E and returns Cancel.
                S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 6, "S1CLM0992E", (string)global::com.pelvitia.mc.s1.cl.Properties.Settings.Default["S1CLM0992E"]);
                S1CLCMLog.error(className_, EXCEPTION_METHOD_NAME, 6, "S1CLM0992E", e3.ToString());
                if (!isSilentMode_)
                {
                    MessageBox.Show(string.Format(MESSAGE, labUrlStr_.Text, "S1CLM0992E", (string)global::com.pelvitia.mc.s1.cl.Properties.Settings.Default["S1CLM0992E"])
                                        , global::com.pelvitia.mc.s1.cl.Properties.Settings.Default.ErrorCtrl_Msg
                                        , MessageBoxButtons.OK
                                        , MessageBoxIcon.Error);
                }
                this.DialogResult = DialogResult.Cancel;
                errorCode_ = "S1CLM0992E";
                this.Close();
            }
            S1CLCMLog.trace(className_, EXCEPTION_METHOD_NAME, 0, "EIXT");
            // Returns Yes only if a path set Yes and did not overwrite it; in practice the
            // outcomes are OK, No, Abort or Cancel as set above.
            return this.DialogResult;
        }
        #endregion
    }
}
