// Stand-in for the browser engine behind Mono's System.Windows.Forms.WebBrowser (Mono ships
// only the Mono.WebBrowser interfaces; Debian has no engine for them). With
// MONO_BROWSER_ENGINE=webkit, Mono.WebBrowser.Manager loads the assembly "mono-webkit" found
// next to the program and creates Mono.WebKit.WebBrowser, this class.
//
// How WinForms drives it (read from Mono's System.Windows.Forms.dll):
//   * WebBrowserBase's constructor calls Load(handle, width, height) and, if it returns true,
//     hooks LoadStarted, LoadCommited, ProgressChanged, LoadFinished (and a few UI events).
//   * Navigate/GoBack/GoForward/Refresh/Stop call Navigation.Go/Back/Forward/Reload/Stop.
//   * LoadStarted  -> ReadyState = Loading,     Navigating event;
//     LoadCommited -> ReadyState = Loaded,      Url, Navigated event;
//     ProgressChanged -> ReadyState = Interactive, ProgressChanged event;
//     LoadFinished -> ReadyState = Complete,    Document available, DocumentCompleted event.
//   * DocumentText is Document.DocumentElement.OuterHTML (setting it sets that OuterHTML);
//     WebBrowser.Document wraps IWebBrowser.Document; HtmlElement.InvokeMember("x") calls
//     element.Owner.InvokeScript("eval ('x()');"), so the element is the one whose Owner was
//     asked for just before.
//   * Mono's DocumentStream getter always returns null, whatever the engine does.
//   * WebBrowser.Refresh() (Navigation.Reload(None)) is also called by Mono's Control whenever
//     the control is disabled, enabled or hidden - every modal dialog disables the form - after
//     WinForms has dropped its Document; the shown page is then completed again at once.
//
// This engine fetches pages with System.Net.WebRequest (which honours http_proxy, so the
// stand-in web server answers), parses them with HtmlAgilityPack and gives the DOM members the
// program's screens use. LoadStarted is raised at once, inside Navigate; the fetch runs on a
// worker thread and LoadCommited/ProgressChanged/LoadFinished are raised together on the UI
// thread (posted to the control), so DocumentCompleted fires once per navigation, after
// Navigate has returned. A failed fetch (no server, timeout) still completes, with a short
// error page; an HTTP error shows the body the server sent.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using Mono.WebBrowser;
using Mono.WebBrowser.DOM;

namespace Mono.WebKit
{
    public class WebBrowser : IWebBrowser
    {
        internal const string BlankUrl = "about:blank";
        const int TimeoutMs = 30000;
        static readonly CookieContainer Cookies = new CookieContainer();

        IntPtr handle;
        Control owner;
        SynchronizationContext uiContext;
        bool initialized;
        readonly Navigation navigation;
        DomDocument document;
        int generation;          // bumped by every navigation and by Stop; stale loads are dropped
        bool loading;
        bool loadedOnce;
        readonly WindowImpl window;

        public WebBrowser()
        {
            navigation = new Navigation(this);
            window = new WindowImpl(this);
            document = DomDocument.Parse(this, "<html><head></head><body></body></html>", BlankUrl, "utf-8");
        }

        // ------------------------------------------------------------------ IWebBrowser

        public bool Load(IntPtr handle, int width, int height)
        {
            this.handle = handle;
            uiContext = SynchronizationContext.Current;
            try { owner = Control.FromHandle(handle); } catch { owner = null; }
            initialized = true;
            return true;
        }

        public void Shutdown() { Interlocked.Increment(ref generation); loading = false; }
        public void FocusIn(FocusOption focus) { }
        public void FocusOut() { }
        public void Activate() { }
        public void Deactivate() { }
        public void Resize(int width, int height) { }

        public void Render(byte[] data)
        {
            Render(DecodeBytes(data ?? new byte[0], null), BlankUrl, "text/html");
        }

        public void Render(string html) { Render(html, BlankUrl, "text/html"); }

        public void Render(string html, string uri, string contentType)
        {
            // Raised later, on the UI thread: WinForms calls Render from its own LoadFinished
            // handler (DocumentStream), so raising the events here would re-enter it.
            int gen = Interlocked.Increment(ref generation);
            loading = true;
            DomDocument doc = DomDocument.Parse(this, html ?? "", string.IsNullOrEmpty(uri) ? BlankUrl : uri, "utf-8");
            Post(delegate {
                if (gen != generation) return;
                RaiseLoadStarted(doc.Url);
                Complete(doc, gen, null);
            });
        }

        public void ExecuteScript(string script) { throw new NotImplementedException(); }

        public bool Initialized { get { return initialized; } }
        public IWindow Window { get { return window; } }
        public IDocument Document { get { return document; } }
        public bool Offline { get; set; }
        public INavigation Navigation { get { return navigation; } }

        public event NodeEventHandler KeyDown { add { } remove { } }
        public event NodeEventHandler KeyPress { add { } remove { } }
        public event NodeEventHandler KeyUp { add { } remove { } }
        public event NodeEventHandler MouseClick { add { } remove { } }
        public event NodeEventHandler MouseDoubleClick { add { } remove { } }
        public event NodeEventHandler MouseDown { add { } remove { } }
        public event NodeEventHandler MouseEnter { add { } remove { } }
        public event NodeEventHandler MouseLeave { add { } remove { } }
        public event NodeEventHandler MouseMove { add { } remove { } }
        public event NodeEventHandler MouseUp { add { } remove { } }
        public event EventHandler Focus { add { } remove { } }
        public event CreateNewWindowEventHandler CreateNewWindow { add { } remove { } }
        public event AlertEventHandler Alert { add { } remove { } }
        public event LoadStartedEventHandler LoadStarted;
        public event LoadCommitedEventHandler LoadCommited;
        public event ProgressChangedEventHandler ProgressChanged;
        public event LoadFinishedEventHandler LoadFinished;
        public event StatusChangedEventHandler StatusChanged;
        public event SecurityChangedEventHandler SecurityChanged { add { } remove { } }
        public event ContextMenuEventHandler ContextMenuShown { add { } remove { } }
        public event NavigationRequestedEventHandler NavigationRequested { add { } remove { } }

        // ------------------------------------------------------------------ loading

        internal DomDocument CurrentDocument { get { return document; } }

        /// <summary>Starts loading url (GET, or POST when postData is given).</summary>
        internal void Navigate(string url, byte[] postData, string contentType, int? historyIndex)
        {
            string target = NormalizeUrl(url, document != null ? document.BaseUrl : null);
            int gen = Interlocked.Increment(ref generation);
            loading = true;
            RaiseLoadStarted(target);
            if (target.StartsWith("about:", StringComparison.OrdinalIgnoreCase)) {
                DomDocument blank = DomDocument.Parse(this, "<html><head></head><body></body></html>", target, "utf-8");
                Post(delegate { Complete(blank, gen, historyIndex); });
                return;
            }
            var worker = new Thread(delegate () {
                DomDocument doc;
                try {
                    doc = Fetch(target, postData, contentType);
                } catch (System.Exception e) {
                    doc = DomDocument.Parse(this, ErrorPage(target, e.Message), target, "utf-8");
                }
                Post(delegate { Complete(doc, gen, historyIndex); });
            });
            worker.IsBackground = true;
            worker.Name = "mono-webkit fetch";
            worker.Start();
        }

        internal void Stop()
        {
            if (!loading) return;
            // The page being loaded is dropped; the shown one is completed again so that a
            // caller waiting for ReadyState = Complete goes on.
            int gen = Interlocked.Increment(ref generation);
            DomDocument doc = document;
            Post(delegate { Complete(doc, gen, navigation.Index); });
        }

        /// <summary>Completes the shown page again, at once (WinForms has dropped its Document and
        /// waits for LoadFinished to take it back); nothing while a page is loading, whose own
        /// completion will do, or before the first page.</summary>
        internal void ReloadShown()
        {
            if (loading || !loadedOnce) return;
            LoadFinished?.Invoke(this, new LoadFinishedEventArgs(document.Url));
        }

        void Complete(DomDocument doc, int gen, int? historyIndex)
        {
            if (gen != generation) return;
            loading = false;
            loadedOnce = true;
            document = doc;
            if (historyIndex.HasValue)
                navigation.MoveTo(historyIndex.Value);
            else if (!doc.Url.StartsWith("about:", StringComparison.OrdinalIgnoreCase))
                navigation.Push(doc.Url);
            LoadCommited?.Invoke(this, new LoadCommitedEventArgs(doc.Url));
            ProgressChanged?.Invoke(this, new ProgressChangedEventArgs(100, 100));
            StatusChanged?.Invoke(this, new StatusChangedEventArgs("", 0));
            LoadFinished?.Invoke(this, new LoadFinishedEventArgs(doc.Url));
        }

        void RaiseLoadStarted(string url)
        {
            LoadStarted?.Invoke(this, new LoadStartedEventArgs(url, ""));
        }

        /// <summary>Runs a on the thread of the control that owns this engine.</summary>
        void Post(Action a)
        {
            MethodInvoker run = delegate { a(); };
            try {
                if (owner == null && handle != IntPtr.Zero) owner = Control.FromHandle(handle);
                if (owner != null && owner.IsHandleCreated && !owner.IsDisposed) {
                    owner.BeginInvoke(run);
                    return;
                }
            } catch (System.Exception) { }
            if (uiContext != null) { uiContext.Post(delegate { a(); }, null); return; }
            a();
        }

        DomDocument Fetch(string url, byte[] postData, string contentType)
        {
            WebRequest request = WebRequest.Create(url);
            request.Timeout = TimeoutMs;
            var http = request as HttpWebRequest;
            if (http != null) {
                http.ReadWriteTimeout = TimeoutMs;
                http.AllowAutoRedirect = true;
                http.CookieContainer = Cookies;
                http.UserAgent = "Mozilla/5.0 (compatible; MSIE 10.0; Windows NT 6.1; mono-webkit)";
                http.Accept = "text/html,application/xhtml+xml,*/*";
                http.Headers["Accept-Language"] = "it-IT,it;q=0.9";
                http.AutomaticDecompression = DecompressionMethods.GZip | DecompressionMethods.Deflate;
            }
            if (postData != null) {
                request.Method = "POST";
                request.ContentType = contentType ?? "application/x-www-form-urlencoded";
                request.ContentLength = postData.Length;
                using (Stream s = request.GetRequestStream()) s.Write(postData, 0, postData.Length);
            }
            WebResponse response;
            try {
                response = request.GetResponse();
            } catch (WebException e) when (e.Response != null) {
                response = e.Response;   // an HTTP error: show what the server sent
            }
            using (response) {
                string finalUrl = response.ResponseUri != null ? response.ResponseUri.AbsoluteUri : url;
                byte[] body;
                using (Stream s = response.GetResponseStream())
                using (var ms = new MemoryStream()) {
                    if (s != null) s.CopyTo(ms);
                    body = ms.ToArray();
                }
                string type = response.ContentType ?? "";
                string mime = type.Split(';')[0].Trim().ToLowerInvariant();
                string charset = CharsetOf(type);
                if (mime == "" || mime.Contains("html") || mime.Contains("xml")) {
                    string text = DecodeBytes(body, charset);
                    return DomDocument.Parse(this, text, finalUrl, charset ?? "utf-8");
                }
                if (mime.StartsWith("text/")) {
                    string text = DecodeBytes(body, charset);
                    return DomDocument.Parse(this, "<html><head><title></title></head><body><pre>" +
                        HtmlEscape(text) + "</pre></body></html>", finalUrl, "utf-8");
                }
                return DomDocument.Parse(this, "<html><head><title>" + HtmlEscape(finalUrl) + "</title></head><body><p>File " +
                    HtmlEscape(finalUrl) + " (" + HtmlEscape(mime) + ", " + body.Length + " byte)</p></body></html>", finalUrl, "utf-8");
            }
        }

        internal static string CookiesFor(string url)
        {
            return Cookies.GetCookieHeader(new Uri(url));
        }

        static string ErrorPage(string url, string reason)
        {
            return "<html><head><title>Pagina non disponibile</title></head><body><h1>Pagina non disponibile</h1>" +
                "<p>Impossibile aprire " + HtmlEscape(url) + ": " + HtmlEscape(reason) + "</p></body></html>";
        }

        internal static string HtmlEscape(string s)
        {
            return (s ?? "").Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("\"", "&quot;");
        }

        static string CharsetOf(string contentType)
        {
            Match m = Regex.Match(contentType ?? "", @"charset\s*=\s*""?([\w.:-]+)", RegexOptions.IgnoreCase);
            return m.Success ? m.Groups[1].Value : null;
        }

        /// <summary>Text of a page: the header's charset, else a meta charset, else UTF-8 when the
        /// bytes are valid UTF-8, else Windows-1252.</summary>
        internal static string DecodeBytes(byte[] body, string charset)
        {
            if (charset == null) {
                string head = Encoding.ASCII.GetString(body, 0, Math.Min(body.Length, 4096));
                Match m = Regex.Match(head, @"<meta[^>]+charset\s*=\s*[""']?([\w.:-]+)", RegexOptions.IgnoreCase);
                if (m.Success) charset = m.Groups[1].Value;
            }
            if (charset != null) {
                try { return Encoding.GetEncoding(charset).GetString(body); } catch (ArgumentException) { }
            }
            try {
                return new UTF8Encoding(false, true).GetString(body);
            } catch (ArgumentException) {
                return Encoding.GetEncoding(1252).GetString(body);
            }
        }

        /// <summary>An absolute URL for an address the program navigates to, fixed up as Internet
        /// Explorer does: "www.x.it/p" is http://www.x.it/p; only "/p", "./p", "../p", "?q" and
        /// "#f" are taken relative to the current page.</summary>
        internal static string NormalizeUrl(string url, string baseUrl)
        {
            url = (url ?? "").Trim();
            if (url == "") return BlankUrl;
            Uri abs;
            if (Regex.IsMatch(url, @"^[a-zA-Z][a-zA-Z0-9+.-]*:") && !Regex.IsMatch(url, @"^[\w.-]+:\d+(/|$)")
                && Uri.TryCreate(url, UriKind.Absolute, out abs))
                return abs.AbsoluteUri;
            if (Regex.IsMatch(url, @"^(/|\.|\?|#)")) {
                string resolved = Resolve(baseUrl, url);
                if (resolved != null) return resolved;
            }
            if (Uri.TryCreate("http://" + url.TrimStart('/'), UriKind.Absolute, out abs))
                return abs.AbsoluteUri;
            return BlankUrl;
        }

        /// <summary>A link of a page made absolute against the page's address (null when the
        /// page has no web address).</summary>
        internal static string Resolve(string baseUrl, string link)
        {
            Uri b, abs;
            if (baseUrl == null || baseUrl.StartsWith("about:", StringComparison.OrdinalIgnoreCase)
                || !Uri.TryCreate(baseUrl, UriKind.Absolute, out b) || !Uri.TryCreate(b, link, out abs))
                return null;
            return abs.AbsoluteUri;
        }
    }

    /// <summary>Back/forward list and the navigation calls of WinForms' WebBrowser.</summary>
    class Navigation : INavigation
    {
        readonly WebBrowser browser;
        readonly List<string> history = new List<string>();
        int index = -1;

        public Navigation(WebBrowser browser) { this.browser = browser; }

        internal int Index { get { return index; } }

        internal void Push(string url)
        {
            if (index >= 0 && index < history.Count && history[index] == url) return; // reload
            if (index + 1 < history.Count) history.RemoveRange(index + 1, history.Count - index - 1);
            history.Add(url);
            index = history.Count - 1;
        }

        internal void MoveTo(int i)
        {
            if (i >= 0 && i < history.Count) index = i;
        }

        public bool Back()
        {
            if (!CanGoBack) return false;
            browser.Navigate(history[index - 1], null, null, index - 1);
            return true;
        }

        public bool Forward()
        {
            if (!CanGoForward) return false;
            browser.Navigate(history[index + 1], null, null, index + 1);
            return true;
        }

        public void Home() { Go(WebBrowser.BlankUrl); }
        public void Reload() { Reload(ReloadOption.None); }

        public void Reload(ReloadOption option)
        {
            // WebBrowser.Refresh() arrives as Reload(None); Mono's WinForms calls it whenever the
            // control is disabled, enabled or hidden (every modal dialog disables the form), so
            // the shown page is given back as it is. Refresh(Completely) fetches it again.
            if (option == ReloadOption.None) { browser.ReloadShown(); return; }
            if (index >= 0) browser.Navigate(history[index], null, null, index);
            else browser.Navigate(browser.CurrentDocument.Url, null, null, null);
        }

        public void Stop() { browser.Stop(); }

        public void Go(int index) { Go(index, true); }

        public void Go(int offset, bool relative)
        {
            int i = relative ? index + offset : offset;
            if (i >= 0 && i < history.Count) browser.Navigate(history[i], null, null, i);
        }

        public void Go(string url) { browser.Navigate(url, null, null, null); }
        public void Go(string url, LoadFlags flags) { Go(url); }

        public bool CanGoBack { get { return index > 0; } }
        public bool CanGoForward { get { return index >= 0 && index < history.Count - 1; } }
        public int HistoryCount { get { return history.Count; } }
    }

    /// <summary>The top window: only its document.</summary>
    class WindowImpl : IWindow
    {
        readonly WebBrowser browser;
        public WindowImpl(WebBrowser browser) { this.browser = browser; }

        public void AttachEventHandler(string eventName, EventHandler handler) { }
        public void DetachEventHandler(string eventName, EventHandler handler) { }
        public void Focus() { }
        public void Open(string url) { browser.Navigation.Go(url); }
        public void ScrollTo(int x, int y) { }
        public IDocument Document { get { return browser.Document; } }
        public IWindowCollection Frames { get { throw new NotImplementedException(); } }
        public string Name { get; set; }
        public IWindow Parent { get { return null; } }
        public string StatusText { get { return ""; } }
        public IWindow Top { get { return this; } }
        public IHistory History { get { throw new NotImplementedException(); } }
        public event EventHandler Load { add { } remove { } }
        public event EventHandler Unload { add { } remove { } }
        public event EventHandler OnFocus { add { } remove { } }
        public event EventHandler OnBlur { add { } remove { } }
        public event EventHandler Error { add { } remove { } }
        public event EventHandler Scroll { add { } remove { } }
    }
}
