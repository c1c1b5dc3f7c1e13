// Stand-in for the Cef3 engine API (CefGlue-shaped): the enums and the handler base classes a
// host derives from. The engine (this stand-in) calls the protected members through the
// internal Invoke* methods.
using System;
using System.IO;

namespace Cef3
{
    public enum CefProcessId { Browser, Renderer }
    [Flags] public enum CefV8PropertyAttribute { None = 0 }
    /// <summary>
    /// This enum has no KeyDown member between RawKeyDown and KeyUp, so KeyUp and Char number one
    /// lower than in CEF, which lists RawKeyDown, KeyDown, KeyUp and Char.
    /// </summary>
    public enum CefKeyEventType { RawKeyDown, KeyUp, Char }
    [Flags] public enum CefEventFlags { None = 0, ShiftDown = 1 << 1, ControlDown = 1 << 2, AltDown = 1 << 3 }
    /// <summary>
    /// Other is the only navigation type in this stub. CEF also has link-clicked, form-submitted,
    /// back-forward, reload and form-resubmitted types, with Other coming after them.
    /// </summary>
    public enum CefNavigationType { Other }
    /// <summary>
    /// Only None and the generic Failed code are defined here. CEF defines many more error codes.
    /// </summary>
    public enum CefErrorCode { None = 0, Failed = -2 }

    public abstract class CefApp
    {
        protected virtual CefRenderProcessHandler GetRenderProcessHandler() { return null; }
        internal CefRenderProcessHandler InvokeGetRenderProcessHandler() { return GetRenderProcessHandler(); }
    }

    public abstract class CefClient
    {
        protected virtual CefContextMenuHandler GetContextMenuHandler() { return null; }
        protected virtual CefKeyboardHandler GetKeyboardHandler() { return null; }
        protected virtual CefDownloadHandler GetDownloadHandler() { return null; }
        protected virtual CefLifeSpanHandler GetLifeSpanHandler() { return null; }
        protected virtual CefLoadHandler GetLoadHandler() { return null; }
        internal CefContextMenuHandler InvokeGetContextMenuHandler() { return GetContextMenuHandler(); }
        internal CefKeyboardHandler InvokeGetKeyboardHandler() { return GetKeyboardHandler(); }
        internal CefDownloadHandler InvokeGetDownloadHandler() { return GetDownloadHandler(); }
        internal CefLifeSpanHandler InvokeGetLifeSpanHandler() { return GetLifeSpanHandler(); }
        internal CefLoadHandler InvokeGetLoadHandler() { return GetLoadHandler(); }
    }

    public abstract class CefRenderProcessHandler
    {
        protected virtual bool OnProcessMessageReceived(CefBrowser browser, CefProcessId sourceProcess, CefProcessMessage message) { return false; }
        protected virtual void OnContextCreated(CefBrowser browser, CefFrame frame, CefV8Context context) { }
        protected virtual CefLoadHandler GetLoadHandler() { return null; }
        protected virtual void OnWebKitInitialized() { }
        protected virtual void OnBrowserCreated(CefBrowser browser) { }
        protected virtual bool OnBeforeNavigation(CefBrowser browser, CefFrame frame, CefRequest request, CefNavigationType navigationType, bool isRedirect) { return false; }
        internal bool InvokeOnProcessMessageReceived(CefBrowser browser, CefProcessId sourceProcess, CefProcessMessage message) { return OnProcessMessageReceived(browser, sourceProcess, message); }
        internal void InvokeOnContextCreated(CefBrowser browser, CefFrame frame, CefV8Context context) { OnContextCreated(browser, frame, context); }
        internal CefLoadHandler InvokeGetLoadHandler() { return GetLoadHandler(); }
        internal void InvokeOnWebKitInitialized()
        {
            CefRuntime.WebKitInitializing = true;
            try { OnWebKitInitialized(); }
            finally { CefRuntime.WebKitInitializing = false; }
        }
        internal void InvokeOnBrowserCreated(CefBrowser browser) { OnBrowserCreated(browser); }
        internal bool InvokeOnBeforeNavigation(CefBrowser browser, CefFrame frame, CefRequest request, CefNavigationType navigationType, bool isRedirect) { return OnBeforeNavigation(browser, frame, request, navigationType, isRedirect); }
    }

    /// <summary>Browser-side load events; OnLoadEnd runs after each frame has loaded.</summary>
    public abstract class CefLoadHandler
    {
        /// <summary>
        /// OnLoadEnd is the only load event this stub offers. CEF's load handler also reports
        /// OnLoadStart and OnLoadError.
        /// </summary>
        protected virtual void OnLoadEnd(CefBrowser browser, CefFrame frame, int httpStatusCode) { }
        internal void InvokeOnLoadEnd(CefBrowser browser, CefFrame frame, int httpStatusCode) { OnLoadEnd(browser, frame, httpStatusCode); }
    }

    /// <summary>Returning true from OnBeforePopup cancels the popup.</summary>
    public abstract class CefLifeSpanHandler
    {
        protected virtual bool OnBeforePopup(CefBrowser browser, CefFrame frame, string targetUrl, string targetFrameName) { return false; }
        internal bool InvokeOnBeforePopup(CefBrowser browser, CefFrame frame, string targetUrl, string targetFrameName) { return OnBeforePopup(browser, frame, targetUrl, targetFrameName); }
    }

    public abstract class CefV8Handler
    {
        protected abstract bool Execute(string name, CefV8Value obj, CefV8Value[] arguments, out CefV8Value returnValue, out string exception);
        internal bool InvokeExecute(string name, CefV8Value obj, CefV8Value[] arguments, out CefV8Value returnValue, out string exception) { return Execute(name, obj, arguments, out returnValue, out exception); }
    }

    public abstract class CefDomVisitor
    {
        protected abstract void Visit(CefDomDocument document);
        internal void InvokeVisit(CefDomDocument document) { Visit(document); }
    }

    public abstract class CefStringVisitor
    {
        protected abstract void Visit(string value);
        internal void InvokeVisit(string value) { Visit(value); }
    }

    public abstract class CefKeyboardHandler
    {
        protected virtual bool OnPreKeyEvent(CefBrowser browser, CefKeyEvent keyEvent, IntPtr osEvent, out bool isKeyboardShortcut) { isKeyboardShortcut = false; return false; }
        internal bool InvokeOnPreKeyEvent(CefBrowser browser, CefKeyEvent keyEvent, IntPtr osEvent, out bool isKeyboardShortcut) { return OnPreKeyEvent(browser, keyEvent, osEvent, out isKeyboardShortcut); }
    }

    public abstract class CefContextMenuHandler
    {
        protected virtual void OnBeforeContextMenu(CefBrowser browser, CefFrame frame, CefContextMenuParams state, CefMenuModel model) { }
        protected virtual bool OnContextMenuCommand(CefBrowser browser, CefFrame frame, CefContextMenuParams state, int commandId, CefEventFlags eventFlags) { return false; }
        internal void InvokeOnBeforeContextMenu(CefBrowser browser, CefFrame frame, CefContextMenuParams state, CefMenuModel model) { OnBeforeContextMenu(browser, frame, state, model); }
        internal bool InvokeOnContextMenuCommand(CefBrowser browser, CefFrame frame, CefContextMenuParams state, int commandId, CefEventFlags eventFlags) { return OnContextMenuCommand(browser, frame, state, commandId, eventFlags); }
    }

    public abstract class CefDownloadHandler
    {
        protected virtual void OnBeforeDownload(CefBrowser browser, CefDownloadItem downloadItem, string suggestedName, CefBeforeDownloadCallback callback) { }
        protected virtual void OnDownloadUpdated(CefBrowser browser, CefDownloadItem downloadItem, CefDownloadItemCallback callback) { }
        internal void InvokeOnBeforeDownload(CefBrowser browser, CefDownloadItem downloadItem, string suggestedName, CefBeforeDownloadCallback callback) { OnBeforeDownload(browser, downloadItem, suggestedName, callback); }
        internal void InvokeOnDownloadUpdated(CefBrowser browser, CefDownloadItem downloadItem, CefDownloadItemCallback callback) { OnDownloadUpdated(browser, downloadItem, callback); }
    }

    public abstract class CefResourceHandler
    {
        protected abstract bool ProcessRequest(CefRequest request, CefCallback callback);
        protected abstract void GetResponseHeaders(CefResponse response, out long responseLength, out string redirectUrl);
        protected abstract bool ReadResponse(Stream response, int bytesToRead, out int bytesRead, CefCallback callback);
        /// <summary>
        /// No Invoke method reaches CanGetCookie, CanSetCookie or Cancel, so this engine never asks
        /// about cookies or cancels a request. CEF calls all three.
        /// </summary>
        protected abstract bool CanGetCookie(CefCookie cookie);
        protected abstract bool CanSetCookie(CefCookie cookie);
        protected abstract void Cancel();
        internal bool InvokeProcessRequest(CefRequest request, CefCallback callback) { return ProcessRequest(request, callback); }
        internal void InvokeGetResponseHeaders(CefResponse response, out long responseLength, out string redirectUrl) { GetResponseHeaders(response, out responseLength, out redirectUrl); }
        internal bool InvokeReadResponse(Stream response, int bytesToRead, out int bytesRead, CefCallback callback) { return ReadResponse(response, bytesToRead, out bytesRead, callback); }
    }

    /// <summary>Makes the resource handler for a registered scheme (CefRuntime.RegisterSchemeHandlerFactory).</summary>
    public abstract class CefSchemeHandlerFactory
    {
        protected abstract CefResourceHandler Create(CefBrowser browser, CefFrame frame, string schemeName, CefRequest request);
        internal CefResourceHandler InvokeCreate(CefBrowser browser, CefFrame frame, string schemeName, CefRequest request) { return Create(browser, frame, schemeName, request); }
    }

    public abstract class CefCookieVisitor
    {
        protected abstract bool Visit(CefCookie cookie, int count, int total, out bool delete);
        internal bool InvokeVisit(CefCookie cookie, int count, int total, out bool delete) { return Visit(cookie, count, total, out delete); }
    }
}
