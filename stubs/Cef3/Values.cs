// Stand-in for the Cef3 engine API (CefGlue-shaped): requests, responses, cookies, key events,
// context menus and downloads, as plain data the host and the handlers exchange.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;

namespace Cef3
{
    public sealed class CefRequest
    {
        NameValueCollection headers = new NameValueCollection(StringComparer.InvariantCultureIgnoreCase);
        public static CefRequest Create() { return new CefRequest { Method = "GET", Url = string.Empty }; }
        public string Method { get; set; }
        public string Url { get; set; }
        public NameValueCollection GetHeaderMap() { return new NameValueCollection(headers); }
        public void SetHeaderMap(NameValueCollection headerMap) { headers = new NameValueCollection(headerMap); }
    }

    public sealed class CefResponse
    {
        NameValueCollection headers = new NameValueCollection();
        public string MimeType { get; set; }
        public int Status { get; set; }
        public string StatusText { get; set; }
        public NameValueCollection GetHeaderMap() { return new NameValueCollection(headers); }
        public void SetHeaderMap(NameValueCollection headerMap) { headers = new NameValueCollection(headerMap); }
    }

    /// <summary>Continue only records that it was called: the engine reads a response at once.</summary>
    public sealed class CefCallback
    {
        public bool IsContinued { get; private set; }
        public void Continue() { IsContinued = true; }
    }

    public abstract class CefCompletionCallback { }

    public sealed class CefCookie
    {
        public string Name { get; set; }
        public string Value { get; set; }
        public string Domain { get; set; }
        public string Path { get; set; }
        public bool Secure { get; set; }
        public bool HttpOnly { get; set; }
        public DateTime Creation { get; set; }
        public DateTime LastAccess { get; set; }
        public DateTime? Expires { get; set; }
    }

    /// <summary>One in-memory cookie store for the process.</summary>
    public sealed class CefCookieManager
    {
        static readonly CefCookieManager global = new CefCookieManager();
        readonly List<CefCookie> cookies = new List<CefCookie>();

        /// <summary>
        /// The callback argument is ignored here. CEF runs it once the cookie store has been
        /// initialized.
        /// </summary>
        public static CefCookieManager GetGlobal(CefCompletionCallback callback) { return global; }

        /// <summary>An empty Domain or Path takes the URL's host or "/".</summary>
        public bool SetCookie(string url, CefCookie cookie)
        {
            // An invalid URL throws here, because the Uri constructor throws on it. CEF instead
            // returns false for such a URL. The cookie is also stored at once, and its Domain and
            // Path are filled in on the caller's own object.
            Uri uri = new Uri(url);
            if (string.IsNullOrEmpty(cookie.Domain)) cookie.Domain = uri.Host;
            if (string.IsNullOrEmpty(cookie.Path)) cookie.Path = "/";
            lock (cookies)
            {
                cookies.RemoveAll(c => c.Name == cookie.Name && c.Domain == cookie.Domain && c.Path == cookie.Path);
                cookies.Add(cookie);
            }
            return true;
        }

        public bool VisitAllCookies(CefCookieVisitor visitor) { return Visit(c => true, visitor); }

        public bool VisitUrlCookies(string url, bool includeHttpOnly, CefCookieVisitor visitor)
        {
            Uri uri;
            if (!Uri.TryCreate(url, UriKind.Absolute, out uri)) return false;
            // A Secure cookie also matches a plain http URL in this stub. CEF gives such cookies
            // only to secure URLs.
            return Visit(c => (includeHttpOnly || !c.HttpOnly)
                && (uri.Host == c.Domain.TrimStart('.') || uri.Host.EndsWith("." + c.Domain.TrimStart('.')))
                && uri.AbsolutePath.StartsWith(c.Path), visitor);
        }

        bool Visit(Predicate<CefCookie> match, CefCookieVisitor visitor)
        {
            List<CefCookie> list;
            lock (cookies) list = cookies.FindAll(match);
            for (int i = 0; i < list.Count; i++)
            {
                bool delete;
                bool more = visitor.InvokeVisit(list[i], i, list.Count, out delete);
                if (delete) lock (cookies) cookies.Remove(list[i]);
                if (!more) break;
            }
            return true;
        }
    }

    public sealed class CefKeyEvent
    {
        public CefKeyEventType EventType { get; set; }
        public CefEventFlags Modifiers { get; set; }
        public int WindowsKeyCode { get; set; }
        public char Character { get; set; }
        public bool FocusOnEditableField { get; set; }
    }

    public sealed class CefContextMenuParams { }

    /// <summary>A separator is kept as command id -1 with an empty label.</summary>
    public sealed class CefMenuModel
    {
        readonly List<KeyValuePair<int, string>> items = new List<KeyValuePair<int, string>>();
        public int Count { get { return items.Count; } }
        public int GetCommandIdAt(int index) { return items[index].Key; }
        public string GetLabelAt(int index) { return items[index].Value; }
        public bool Clear() { items.Clear(); return true; }
        public bool AddSeparator() { items.Add(new KeyValuePair<int, string>(-1, string.Empty)); return true; }
        public bool AddItem(int commandId, string label) { items.Add(new KeyValuePair<int, string>(commandId, label)); return true; }
    }

    public sealed class CefDownloadItem
    {
        public long TotalBytes { get; internal set; }
        public long ReceivedBytes { get; internal set; }
        public long CurrentSpeed { get; internal set; }
        public int PercentComplete { get; internal set; }
        public string Url { get; internal set; }
        public string SuggestedFileName { get; internal set; }
        public string MimeType { get; internal set; }
        public bool IsComplete { get; internal set; }
        public bool IsInProgress { get; internal set; }
    }

    /// <summary>Continue records the path; no save dialog is ever shown.</summary>
    public sealed class CefBeforeDownloadCallback
    {
        internal string DownloadPath;
        public void Continue(string downloadPath, bool showDialog) { DownloadPath = downloadPath; }
    }

    public sealed class CefDownloadItemCallback { }
}
