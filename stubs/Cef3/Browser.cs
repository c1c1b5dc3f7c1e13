// Stand-in for the Cef3 engine API (CefGlue-shaped): runtime, browser, host and frame. Everything
// runs in one process (as with SingleProcess): SendProcessMessage reaches the render-process
// handler synchronously, and a page is the HTML it was given (a string, a file:// URL or what a
// registered scheme handler returns); there is no network. As in the engine, a load ends later:
// OnLoadEnd is posted to the caller's message loop when there is one.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Threading;

namespace Cef3
{
    public sealed class CefSettings
    {
        public bool SingleProcess { get; set; }
        public string UserAgent { get; set; }
        public string CachePath { get; set; }
        public string Locale { get; set; }
    }

    public static class CefRuntime
    {
        internal static CefSettings Settings;
        internal static CefApp App;
        static readonly Dictionary<string, CefSchemeHandlerFactory> schemes = new Dictionary<string, CefSchemeHandlerFactory>(StringComparer.OrdinalIgnoreCase);
        /// <summary>Each extension's code and handler by its name; registering a name again replaces it.</summary>
        internal static readonly Dictionary<string, KeyValuePair<string, CefV8Handler>> Extensions = new Dictionary<string, KeyValuePair<string, CefV8Handler>>();

        /// <summary>Unlike the real engine, a second call replaces the app; browsers keep the render handler they were created with.</summary>
        public static void Initialize(CefSettings settings, CefApp application)
        {
            Settings = settings;
            App = application;
        }

        public static void Shutdown() { App = null; }

        /// <summary>True while the render handler's OnWebKitInitialized runs.</summary>
        internal static bool WebKitInitializing;

        /// <summary>As in the engine, an extension is taken only during OnWebKitInitialized; elsewhere this fails.</summary>
        public static bool RegisterExtension(string extensionName, string javascriptCode, CefV8Handler handler)
        {
            if (!WebKitInitializing) return false;
            Extensions[extensionName] = new KeyValuePair<string, CefV8Handler>(javascriptCode, handler);
            return true;
        }

        public static bool RegisterSchemeHandlerFactory(string schemeName, string domainName, CefSchemeHandlerFactory factory)
        {
            schemes[schemeName] = factory;
            return true;
        }

        internal static CefSchemeHandlerFactory GetSchemeHandlerFactory(string scheme)
        {
            CefSchemeHandlerFactory factory;
            schemes.TryGetValue(scheme, out factory);
            return factory;
        }
    }

    public sealed class CefProcessMessage
    {
        public string Name { get; private set; }
        public static CefProcessMessage Create(string name) { return new CefProcessMessage { Name = name }; }
    }

    public sealed class CefBrowser
    {
        static int lastId;
        readonly CefFrame mainFrame;
        readonly CefBrowserHost host;
        internal readonly CefClient Client;
        internal readonly CefRenderProcessHandler RenderHandler;

        internal CefBrowser(CefClient client)
        {
            Identifier = System.Threading.Interlocked.Increment(ref lastId);
            Client = client;
            RenderHandler = CefRuntime.App == null ? null : CefRuntime.App.InvokeGetRenderProcessHandler();
            mainFrame = new CefFrame(this, Identifier);
            host = new CefBrowserHost(this);
        }

        public int Identifier { get; private set; }
        public long[] GetFrameIdentifiers() { return new long[] { mainFrame.Identifier }; }
        public CefFrame GetFrame(long identifier) { return identifier == mainFrame.Identifier ? mainFrame : null; }
        public CefFrame GetMainFrame() { return mainFrame; }
        public CefBrowserHost GetHost() { return host; }

        /// <summary>Loads finish before LoadUrl returns, so there is nothing to stop.</summary>
        public void StopLoad() { }

        /// <summary>A message to the renderer is handled before this returns.</summary>
        public bool SendProcessMessage(CefProcessId target, CefProcessMessage message)
        {
            if (target != CefProcessId.Renderer || RenderHandler == null) return false;
            // An error in the renderer stays there, as it would in its own process.
            try { return RenderHandler.InvokeOnProcessMessageReceived(this, CefProcessId.Browser, message); }
            catch (Exception) { return false; }
        }
    }

    /// <summary>Browser-process side of a browser, and the entry points a host uses to drive it.</summary>
    public sealed class CefBrowserHost
    {
        readonly CefBrowser browser;
        internal CefBrowserHost(CefBrowser browser) { this.browser = browser; }

        /// <summary>Creates the browser (the parent window is not used) and loads url unless it is empty.</summary>
        public static CefBrowser CreateBrowserSync(IntPtr parentHandle, CefClient client, string url)
        {
            CefBrowser browser = new CefBrowser(client);
            if (browser.RenderHandler != null)
            {
                browser.RenderHandler.InvokeOnWebKitInitialized();
                browser.RenderHandler.InvokeOnBrowserCreated(browser);
            }
            if (!string.IsNullOrEmpty(url)) browser.GetMainFrame().LoadUrl(url);
            return browser;
        }

        public bool IsClosed { get; private set; }
        public void CloseBrowser(bool forceClose) { IsClosed = true; }

        /// <summary>Passes a key event to the client's keyboard handler; returns what OnPreKeyEvent returns.</summary>
        public bool SendKeyEvent(CefKeyEvent keyEvent)
        {
            CefKeyboardHandler handler = browser.Client == null ? null : browser.Client.InvokeGetKeyboardHandler();
            bool isShortcut;
            return handler != null && handler.InvokeOnPreKeyEvent(browser, keyEvent, IntPtr.Zero, out isShortcut);
        }

        /// <summary>Offers a popup to the life-span handler; returns true when it was cancelled.</summary>
        public bool OpenPopup(string targetUrl)
        {
            CefLifeSpanHandler handler = browser.Client == null ? null : browser.Client.InvokeGetLifeSpanHandler();
            return handler != null && handler.InvokeOnBeforePopup(browser, browser.GetMainFrame(), targetUrl, string.Empty);
        }

        /// <summary>Builds the context menu through the client's handler and returns it.</summary>
        public CefMenuModel ShowContextMenu()
        {
            CefMenuModel model = new CefMenuModel();
            CefContextMenuHandler handler = browser.Client == null ? null : browser.Client.InvokeGetContextMenuHandler();
            if (handler != null) handler.InvokeOnBeforeContextMenu(browser, browser.GetMainFrame(), new CefContextMenuParams(), model);
            return model;
        }

        public bool RunContextMenuCommand(int commandId)
        {
            CefContextMenuHandler handler = browser.Client == null ? null : browser.Client.InvokeGetContextMenuHandler();
            return handler != null && handler.InvokeOnContextMenuCommand(browser, browser.GetMainFrame(), new CefContextMenuParams(), commandId, CefEventFlags.None);
        }

        /// <summary>
        /// Downloads a file:// URL: OnBeforeDownload, then, when the handler continued, the copy to
        /// the chosen path (no dialog is shown) and OnDownloadUpdated in progress and complete.
        /// </summary>
        public void StartDownload(string url)
        {
            CefDownloadHandler handler = browser.Client == null ? null : browser.Client.InvokeGetDownloadHandler();
            if (handler == null) return;
            string source = new Uri(url).LocalPath;
            CefDownloadItem item = new CefDownloadItem { Url = url, SuggestedFileName = Path.GetFileName(source), MimeType = "application/octet-stream", TotalBytes = new FileInfo(source).Length };
            CefBeforeDownloadCallback callback = new CefBeforeDownloadCallback();
            handler.InvokeOnBeforeDownload(browser, item, item.SuggestedFileName, callback);
            if (callback.DownloadPath == null) return;
            item.IsInProgress = true;
            handler.InvokeOnDownloadUpdated(browser, item, new CefDownloadItemCallback());
            File.Copy(source, callback.DownloadPath, true);
            item.ReceivedBytes = item.TotalBytes;
            item.PercentComplete = 100;
            item.IsInProgress = false;
            item.IsComplete = true;
            handler.InvokeOnDownloadUpdated(browser, item, new CefDownloadItemCallback());
        }
    }

    public sealed class CefFrame
    {
        readonly CefBrowser browser;
        string source = string.Empty;
        internal CefDomDocument Document;

        internal CefFrame(CefBrowser browser, long identifier)
        {
            this.browser = browser;
            Identifier = identifier;
            Url = string.Empty;
            Document = new CefDomDocument(string.Empty);
            V8Context = new CefV8Context(this);
        }

        public long Identifier { get; private set; }
        public string Url { get; private set; }
        public CefV8Context V8Context { get; private set; }
        public CefBrowser Browser { get { return browser; } }

        public void VisitDom(CefDomVisitor visitor) { visitor.InvokeVisit(Document); }

        /// <summary>The visitor gets the page source before this returns.</summary>
        public void GetSource(CefStringVisitor visitor) { visitor.InvokeVisit(source); }

        public void ExecuteJavaScript(string code, string url, int line) { V8Context.Execute(code); }

        public void LoadUrl(string url)
        {
            CefRequest request = CefRequest.Create();
            request.Url = url;
            LoadRequest(request);
        }

        /// <summary>file:// reads the file, a registered scheme its handler's response; anything else loads an empty page.</summary>
        public void LoadRequest(CefRequest request)
        {
            string html = string.Empty, url = request.Url;
            Uri uri;
            if (Uri.TryCreate(url, UriKind.Absolute, out uri))
            {
                CefSchemeHandlerFactory factory = CefRuntime.GetSchemeHandlerFactory(uri.Scheme);
                if (factory != null) html = ReadResource(factory, request, uri.Scheme);
                else if (uri.IsFile && File.Exists(uri.LocalPath)) html = File.ReadAllText(uri.LocalPath);
            }
            LoadString(html, url);
        }

        string ReadResource(CefSchemeHandlerFactory factory, CefRequest request, string scheme)
        {
            CefCallback callback = new CefCallback();
            CefResourceHandler handler = factory.InvokeCreate(browser, this, scheme, request);
            if (handler == null || !handler.InvokeProcessRequest(request, callback)) return string.Empty;
            long length;
            string redirect;
            handler.InvokeGetResponseHeaders(new CefResponse(), out length, out redirect);
            MemoryStream data = new MemoryStream();
            int read;
            while (handler.InvokeReadResponse(data, 4096, out read, callback)) { }
            return Encoding.UTF8.GetString(data.ToArray());
        }

        /// <summary>Replaces the page: a new DOM and script context, then OnContextCreated; OnLoadEnd follows.</summary>
        public void LoadString(string html, string url)
        {
            CefRequest request = CefRequest.Create();
            request.Url = url;
            if (browser.RenderHandler != null && browser.RenderHandler.InvokeOnBeforeNavigation(browser, this, request, CefNavigationType.Other, false)) return;
            source = html ?? string.Empty;
            Url = url ?? string.Empty;
            Document = new CefDomDocument(source);
            V8Context = new CefV8Context(this);
            if (browser.RenderHandler != null) browser.RenderHandler.InvokeOnContextCreated(browser, this, V8Context);
            CefLoadHandler loadHandler = browser.Client == null ? null : browser.Client.InvokeGetLoadHandler();
            if (loadHandler == null) return;
            SynchronizationContext loop = SynchronizationContext.Current;
            if (loop == null) loadHandler.InvokeOnLoadEnd(browser, this, 200);
            else loop.Post(state => loadHandler.InvokeOnLoadEnd(browser, this, 200), null);
        }
    }
}
