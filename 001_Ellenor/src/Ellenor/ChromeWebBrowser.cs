/*
 * Hosts a CEF browser inside a Windows Forms control and turns its callbacks into .NET events.
 * Initialize starts the runtime in single-process mode, publishes the control and a new
 * DatabaseHelper in BrowserRegistry.GlobalScope, and registers the dump scheme. The browser itself
 * is created only once both settings and a window handle exist, by whichever of Initialize or
 * OnHandleCreated runs second. Queries that need a reply go through SendAndWait, which clears the
 * shared IsLoaded flag, sends a pipe-separated message to the renderer and polls until the flag is
 * set; the answer is then read from GlobalScope. The nested Client gives CEF one handler per
 * concern, and those handlers call the internal On* methods to raise the public events.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Windows.Forms;
using Cef3;

namespace Ellenor
{
    public delegate void NewWindowEventHandler(object sender, NewWindowEventArgs e);
    public delegate void BrowserKeyDownEventHandler(object sender, BrowserKeyDownEventArgs e);

    /// <summary>
    /// Initialize copies these three values straight into CefSettings; the tests pass a new
    /// instance with every member left null.
    /// </summary>
    public class CSharpBrowserSettings
    {
        public string UserAgent { get; set; }
        public string CachePath { get; set; }
        public string Locale { get; set; }
    }

    /// <summary>A download's progress, as the download handler passes it.</summary>
    public class DownloadEventArgs : EventArgs
    {
        public DownloadEventArgs(long totalBytes, long receivedBytes, long currentSpeed, int percentComplete, string url, string suggestedFileName, string mimeType, bool isComplete, bool isInProgress)
        {
            TotalBytes = totalBytes; ReceivedBytes = receivedBytes; CurrentSpeed = currentSpeed; PercentComplete = percentComplete;
            Url = url; SuggestedFileName = suggestedFileName; MimeType = mimeType; IsComplete = isComplete; IsInProgress = isInProgress;
        }
        public long TotalBytes { get; }
        public long ReceivedBytes { get; }
        public long CurrentSpeed { get; }
        public int PercentComplete { get; }
        public string Url { get; }
        public string SuggestedFileName { get; }
        public string MimeType { get; }
        public bool IsComplete { get; }
        public bool IsInProgress { get; }
    }

    /// <summary>
    /// The browser control. The constructor starts nothing; Initialize starts the engine, and the
    /// browser is created once the control has its window handle. Commands go to the renderer as
    /// process messages named from the same string-table ids that JsBridgeRenderHandler compares.
    /// </summary>
    public class ChromeWebBrowser : UserControl
    {
        /// <summary>
        /// Signature of the callbacks stored by BindElementListener; in the tests the sender
        /// arrives as the clicked element's CefDomNode.
        /// </summary>
        public delegate void TCallBackElementEventListener(object sender, EventArgs e);

        /// <summary>Scheme whose pages show the request they were asked with (RequestDumpHandler).</summary>
        internal const string DumpScheme = "dump";
        /// <summary>
        /// Null until CreateBrowser runs and again after CloseBrowser; the public commands test it
        /// first, so calls made before creation do nothing or give null or false, except Navigate,
        /// which keeps its URL.
        /// </summary>
        internal CefBrowser cefBrowser;
        /// <summary>
        /// Its being non-null is also how OnHandleCreated knows that Initialize has already run.
        /// </summary>
        CSharpBrowserSettings settings;
        /// <summary>
        /// URL remembered by Navigate before the browser exists and passed to CreateBrowserSync; it
        /// is not cleared afterwards.
        /// </summary>
        string startUrl;
        /// <summary>
        /// Keyed by label, so a second BindElementListener with the same label replaces the earlier
        /// binding.
        /// </summary>
        readonly Dictionary<string, ListenerBinding> bindings = new Dictionary<string, ListenerBinding>();
        /// <summary>Screen width and height for the renderer's sizing script (SetScreenSize).</summary>
        internal int ScreenWidth, ScreenHeight;

        public bool ShowDefContextMenu { get; set; }

        public event NewWindowEventHandler NewWindow;
        public event EventHandler DocumentCompleted;
        public event BrowserKeyDownEventHandler BrowserKeyDown;
        public event EventHandler BeforeDownload;
        public event EventHandler<DownloadEventArgs> DownloadUpdated;

        public void Initialize(CSharpBrowserSettings settings)
        {
            this.settings = settings;
            CefRenderBridge.JsBridgeRenderHandler renderHandler = new CefRenderBridge.JsBridgeRenderHandler();
            // The render handler is given this control before the runtime starts, so its callbacks
            // can reach the control from the first page on.
            renderHandler.SetBrowser(this);
            // SingleProcess keeps the renderer in this process, which is what lets the render
            // handler and this control exchange replies through the static fields of
            // BrowserRegistry.GlobalScope.
            CefRuntime.Initialize(new CefSettings { SingleProcess = true, UserAgent = settings.UserAgent, CachePath = settings.CachePath, Locale = settings.Locale }, new App(renderHandler));
            // WebBrowser and Browser both point at this same control.
            BrowserRegistry.GlobalScope.WebBrowser = this;
            BrowserRegistry.GlobalScope.Browser = this;
            BrowserRegistry.GlobalScope.Database = new DataAccess.DatabaseHelper();
            CefRuntime.RegisterSchemeHandlerFactory(DumpScheme, null, new DumpSchemeFactory());
            // If the handle already exists, OnHandleCreated has already run and did not create the
            // browser, so it is created here instead.
            if (IsHandleCreated) CreateBrowser();
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            // The cefBrowser check stops a second browser from being created when the handle is
            // recreated while one still exists.
            if (settings != null && cefBrowser == null) CreateBrowser();
        }

        /// <summary>
        /// CreateBrowserSync returns the browser before the method ends, so commands can follow at
        /// once; startUrl may be null, as when the tests call Open(null).
        /// </summary>
        void CreateBrowser() { cefBrowser = CefBrowserHost.CreateBrowserSync(Handle, new Client(this), startUrl); }

        /// <summary>Before the browser exists, the URL is kept and loaded when it is created.</summary>
        public void Navigate(string url)
        {
            if (cefBrowser == null) startUrl = url;
            else cefBrowser.GetMainFrame().LoadUrl(url);
        }

        public void LoadHtml(string html, string url)
        {
            // Unlike Navigate, this keeps nothing when the browser does not exist yet; the HTML is
            // simply dropped.
            if (cefBrowser != null) cefBrowser.GetMainFrame().LoadString(html, url);
        }

        public void Stop()
        {
            if (cefBrowser != null) cefBrowser.StopLoad();
        }

        public string GetPageSource()
        {
            StringCapture.StringCaptureVisitor visitor = new StringCapture.StringCaptureVisitor();
            // With no browser, nothing is requested and whatever the new visitor holds in
            // CapturedText is returned.
            if (cefBrowser != null) cefBrowser.GetMainFrame().GetSource(visitor);
            return (string)visitor.CapturedText;
        }

        public void ExecuteScript(string script)
        {
            if (cefBrowser == null) return;
            CefFrame frame = cefBrowser.GetMainFrame();
            // The frame's current URL is used as the script's URL and 0 as its start line; no
            // value comes back, which is what EvaluateScript is for.
            frame.ExecuteJavaScript(script, frame.Url, 0);
        }

        /// <summary>The script's value, or null when it fails or no reply comes in time.</summary>
        public object EvaluateScript(string script)
        {
            // String-table entry 2360 names the evaluate command; the renderer stores the value in
            // ScriptResult and then sets IsLoaded. Numbers come back as doubles, so "6*7" gives
            // 42.0.
            return SendAndWait(ProcessMessages.StringTable.GetString(2360) + "|" + script) ? BrowserRegistry.GlobalScope.ScriptResult : null;
        }

        public string GetElementValue(string id)
        {
            // Convert.ToString turns a null ElementValue into "", so an id with no element gives
            // "" rather than null; null means no reply arrived in time.
            return SendAndWait(ProcessMessages.StringTable.GetString(2292) + "|" + id) ? Convert.ToString(BrowserRegistry.GlobalScope.ElementValue) : null;
        }

        public void SetElementValue(string id, string value)
        {
            // No wait follows: unlike GetElementValue, this sends the message and returns without
            // checking for a reply.
            if (cefBrowser != null) cefBrowser.SendProcessMessage(CefProcessId.Renderer, CefProcessMessage.Create(ProcessMessages.StringTable.GetString(2326) + "|" + id + "|" + value));
        }

        /// <summary>Keeps the binding under its label and sends the bind-listener command for it.</summary>
        public bool BindElementListener(string label, string indexPath, TCallBackElementEventListener listener)
        {
            // The index path is stored as the binding's id; only the label is sent to the
            // renderer, and GetBinding maps the label back to this binding.
            ListenerBinding binding = new ListenerBinding { id = indexPath };
            binding.SetLabel(label);
            binding.SetListener(listener);
            // Stored before the message is sent, so a reply that arrives during the wait can
            // already find the binding.
            bindings[label] = binding;
            // False when no reply comes within 5 s; the binding stays stored either way.
            return SendAndWait(ProcessMessages.StringTable.GetString(2392) + "|" + label);
        }

        /// <summary>The page's element tree and its URL's cookies; null before the browser exists.</summary>
        public Core.CwbDocument GetDocument()
        {
            if (cefBrowser == null) return null;
            Core.CwbDocument document = new Core.CwbDocument(cefBrowser);
            document.Load();
            return document;
        }

        public void SetScreenSize(int width, int height)
        {
            // Only stored here; the tests set these values before Initialize and later read them
            // back from the page's t_sz variable.
            ScreenWidth = width;
            ScreenHeight = height;
        }

        public void CloseBrowser()
        {
            // The argument true forces the close; the field is cleared in every case, so later
            // calls behave as they do before creation.
            if (cefBrowser != null) cefBrowser.GetHost().CloseBrowser(true);
            cefBrowser = null;
        }

        /// <summary>Sends a renderer command and waits up to 5 s for IsLoaded; false when none came.</summary>
        bool SendAndWait(string message)
        {
            if (cefBrowser == null) return false;
            // Cleared before sending, so a flag left over from an earlier reply is not taken as
            // this command's answer.
            BrowserRegistry.GlobalScope.IsLoaded = false;
            cefBrowser.SendProcessMessage(CefProcessId.Renderer, CefProcessMessage.Create(message));
            // Polls every 10 ms on the calling thread for up to 5 s; the wait ends early only when
            // the renderer side sets IsLoaded.
            DateTime end = DateTime.Now.AddSeconds(5);
            while (!BrowserRegistry.GlobalScope.IsLoaded && DateTime.Now < end) Thread.Sleep(10);
            // The flag is read once more, so a reply that lands right at the deadline still counts
            // as success.
            return BrowserRegistry.GlobalScope.IsLoaded;
        }

        internal void OnBrowserKeyDown(bool alt, bool ctrl, bool shift, bool focusOnEditableField, int keyCode, char character)
        {
            // The int key code becomes Keys inside the event args; modifiers stay separate flags.
            BrowserKeyDown?.Invoke(this, new BrowserKeyDownEventArgs(alt, ctrl, shift, focusOnEditableField, keyCode, character));
        }

        internal ListenerBinding GetBinding(string bindingName)
        {
            ListenerBinding binding;
            // TryGetValue leaves the out value null for an unknown name, so the method then
            // returns null.
            bindings.TryGetValue(bindingName, out binding);
            return binding;
        }

        internal void OnBeforeDownload() { BeforeDownload?.Invoke(this, EventArgs.Empty); }

        /// <summary>
        /// The download handler's figures are passed through unchanged into the event args.
        /// </summary>
        internal void OnDownloadUpdated(long totalBytes, long receivedBytes, long currentSpeed, int percentComplete, string url, string suggestedFileName, string mimeType, bool isComplete, bool isInProgress)
        {
            DownloadUpdated?.Invoke(this, new DownloadEventArgs(totalBytes, receivedBytes, currentSpeed, percentComplete, url, suggestedFileName, mimeType, isComplete, isInProgress));
        }

        sealed class DumpSchemeFactory : CefSchemeHandlerFactory
        {
            protected override CefResourceHandler Create(CefBrowser browser, CefFrame frame, string schemeName, CefRequest request) { return new CefResourceDump.RequestDumpHandler(); }
        }

        sealed class App : CefApp
        {
            readonly CefRenderProcessHandler renderHandler;
            public App(CefRenderProcessHandler renderHandler) { this.renderHandler = renderHandler; }
            /// <summary>
            /// The render handler built in Initialize is the only process-level handler this app
            /// supplies.
            /// </summary>
            protected override CefRenderProcessHandler GetRenderProcessHandler() { return renderHandler; }
        }

        sealed class Client : CefClient
        {
            readonly CefContextMenuHandler menu;
            readonly CefKeyboardHandler keyboard;
            readonly CefDownloadHandler download;
            readonly CefLifeSpanHandler lifeSpan;
            readonly CefLoadHandler load;
            /// <summary>
            /// Each browser gets its own handler of each kind, and each handler holds the owning
            /// control.
            /// </summary>
            public Client(ChromeWebBrowser owner)
            {
                menu = new ChromeContextMenu(owner);
                keyboard = new CefKeyboardForwarding.KeyboardEventForwarder(owner);
                download = new Downloads.DownloadEventHandler(owner);
                lifeSpan = new LifeSpan(owner);
                load = new LoadEvents(owner);
            }
            protected override CefContextMenuHandler GetContextMenuHandler() { return menu; }
            protected override CefKeyboardHandler GetKeyboardHandler() { return keyboard; }
            protected override CefDownloadHandler GetDownloadHandler() { return download; }
            protected override CefLifeSpanHandler GetLifeSpanHandler() { return lifeSpan; }
            protected override CefLoadHandler GetLoadHandler() { return load; }
        }

        /// <summary>A popup is cancelled and offered to NewWindow instead.</summary>
        sealed class LifeSpan : CefLifeSpanHandler
        {
            readonly ChromeWebBrowser owner;
            public LifeSpan(ChromeWebBrowser owner) { this.owner = owner; }
            protected override bool OnBeforePopup(CefBrowser browser, CefFrame frame, string targetUrl, string targetFrameName)
            {
                // The popup's URL is passed on without any request object.
                owner.NewWindow?.Invoke(owner, new NewWindowEventArgs(targetUrl, null));
                // Returning true cancels the popup, so the page opens elsewhere only if a
                // NewWindow handler navigates to it.
                return true;
            }
        }

        sealed class LoadEvents : CefLoadHandler
        {
            readonly ChromeWebBrowser owner;
            public LoadEvents(ChromeWebBrowser owner) { this.owner = owner; }
            protected override void OnLoadEnd(CefBrowser browser, CefFrame frame, int httpStatusCode)
            {
                // Loads in sub-frames are ignored, so DocumentCompleted is raised once per
                // main-frame load.
                if (frame == browser.GetMainFrame()) owner.DocumentCompleted?.Invoke(owner, EventArgs.Empty);
            }
        }
    }
}
