// Plain stand-in for Microsoft.Web.WebView2 (WinForms control and core), which needs Microsoft
// Edge's runtime, found only on Windows. It shows the page it is given as HTML text in a
// read-only text box. "Save page" in the box's context menu (or Ctrl+S) raises DownloadStarting,
// so that the caller's own save code runs, and then copies the page to the path it chose.
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace Microsoft.Web.WebView2.Core
{
    public class CoreWebView2Environment
    {
        /// <summary>
        /// Both arguments are ignored here; WebView2 uses them to locate its runtime and user data
        /// folder.
        /// </summary>
        public static Task<CoreWebView2Environment> CreateAsync(string browserExecutableFolder, string userDataFolder)
        {
            return Task.FromResult(new CoreWebView2Environment());
        }
    }

    public class CoreWebView2DownloadOperation
    {
        public string ResultFilePath { get; internal set; }
    }

    public class CoreWebView2DownloadStartingEventArgs : EventArgs
    {
        public CoreWebView2DownloadOperation DownloadOperation { get; internal set; }
        public string ResultFilePath { get; set; }
        public bool Cancel { get; set; }
    }

    public class CoreWebView2
    {
        private readonly TextBox view_;
        private string pagePath_;

        public event EventHandler<CoreWebView2DownloadStartingEventArgs> DownloadStarting;

        internal CoreWebView2(TextBox view)
        {
            view_ = view;
        }

        /// <summary>Shows the page at a URI or a local path.</summary>
        public void Navigate(string uri)
        {
            Uri parsed;
            pagePath_ = Uri.TryCreate(uri, UriKind.Absolute, out parsed) && parsed.IsFile ? parsed.LocalPath : uri;
            // Unlike WebView2, which renders the page, this shows a local file's raw text, or for
            // any other URI just the URI string.
            view_.Text = File.Exists(pagePath_) ? File.ReadAllText(pagePath_) : uri;
        }

        internal void SavePage()
        {
            if (pagePath_ == null || !File.Exists(pagePath_))
            {
                return;
            }
            string suggested = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), Path.GetFileName(pagePath_));
            CoreWebView2DownloadStartingEventArgs e = new CoreWebView2DownloadStartingEventArgs();
            e.DownloadOperation = new CoreWebView2DownloadOperation { ResultFilePath = suggested };
            e.ResultFilePath = suggested;
            if (DownloadStarting != null)
            {
                DownloadStarting(this, e);
            }
            if (!e.Cancel)
            {
                File.Copy(pagePath_, e.ResultFilePath, true);
            }
        }
    }
}

namespace Microsoft.Web.WebView2.WinForms
{
    using Microsoft.Web.WebView2.Core;

    public class CoreWebView2CreationProperties
    {
    }

    public class WebView2 : Control, ISupportInitialize
    {
        private readonly TextBox view_ = new TextBox();

        public WebView2()
        {
            view_.Multiline = true;
            view_.ReadOnly = true;
            view_.ScrollBars = ScrollBars.Both;
            view_.Dock = DockStyle.Fill;
            view_.ContextMenu = new ContextMenu(new[] { new MenuItem("ページを保存(&S)", (s, e) => SavePage()) });
            view_.KeyDown += (s, e) => { if (e.Control && e.KeyCode == Keys.S) SavePage(); };
            Controls.Add(view_);
        }

        public CoreWebView2CreationProperties CreationProperties { get; set; }
        /// <summary>
        /// Zoom and background color are only stored; the text box never uses them.
        /// </summary>
        public Color DefaultBackgroundColor { get; set; }
        public double ZoomFactor { get; set; }
        public CoreWebView2 CoreWebView2 { get; private set; }

        public Uri Source
        {
            get { return source_; }
            // Setting Source before EnsureCoreWebView2Async only stores it here; WebView2 would
            // start initialization and then navigate.
            set
            {
                source_ = value;
                if (CoreWebView2 != null && value != null)
                {
                    CoreWebView2.Navigate(value.ToString());
                }
            }
        }
        private Uri source_;

        public Task EnsureCoreWebView2Async(CoreWebView2Environment environment = null)
        {
            if (CoreWebView2 == null)
            {
                CoreWebView2 = new CoreWebView2(view_);
            }
            return Task.FromResult(0);
        }

        private void SavePage()
        {
            if (CoreWebView2 != null)
            {
                CoreWebView2.SavePage();
            }
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
