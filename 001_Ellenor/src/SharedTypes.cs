/*
 * Holds what several parts of the program share: a lazily loaded string table whose entries name
 * the commands passed between the browser control and its renderer, the enums used for message
 * kinds and cookie filtering, the static GlobalScope through which the control and the renderer
 * hand over replies, and the element and cookie types of the document model. The table is read on
 * the first GetString call and never again, so the file has to exist before that first call.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Cef3;

namespace ProcessMessages
{
    /// <summary>
    /// The assembly's string table. Read once, on the first lookup, from
    /// Ellenor.strings beside the assembly: one entry a line, id TAB text, with \n \r \t \\
    /// escapes. An id the file lacks, or a missing file, gives "".
    /// </summary>
    internal static class StringTable
    {
        /// <summary>
        /// Null until the first GetString call; after that it stays fixed for the life of the
        /// process.
        /// </summary>
        static Dictionary<int, string> table;
        static readonly object sync = new object();

        internal static string GetString(int id)
        {
            // The lock keeps two threads that make the first call at the same time from loading
            // the file twice.
            lock (sync)
            {
                // Assembly.Location is this assembly's own path, so the file must sit beside the
                // DLL; the working directory does not matter.
                if (table == null) table = Load(Path.Combine(Path.GetDirectoryName(typeof(StringTable).Assembly.Location), "Ellenor.strings"));
            }
            string text;
            // An unknown id gives "", so a command built from it begins with just the separator:
            // GetString(2360) + "|" + "6*7" becomes "|6*7".
            return table.TryGetValue(id, out text) ? text : string.Empty;
        }

        static Dictionary<int, string> Load(string path)
        {
            Dictionary<int, string> entries = new Dictionary<int, string>();
            // A missing file yields an empty table that is still cached, so the file is not looked
            // for again.
            if (!File.Exists(path)) return entries;
            foreach (string line in File.ReadAllLines(path, Encoding.UTF8))
            {
                int tab = line.IndexOf('\t');
                int id;
                // Lines with no tab or a non-numeric id are skipped; int.TryParse also accepts
                // surrounding white space and a sign, so " 12" and "-1" count as ids.
                if (tab < 0 || !int.TryParse(line.Substring(0, tab), out id)) continue;
                StringBuilder text = new StringBuilder();
                for (int i = tab + 1; i < line.Length; i++)
                {
                    char c = line[i];
                    // A backslash as the last character stays literal; any other escaped character
                    // stands for itself, so a\tb gives a, tab, b and \\ gives one backslash.
                    if (c == '\\' && i + 1 < line.Length)
                    {
                        char e = line[++i];
                        c = e == 'n' ? '\n' : e == 'r' ? '\r' : e == 't' ? '\t' : e;
                    }
                    text.Append(c);
                }
                // When an id appears more than once, the last line's text is kept.
                entries[id] = text.ToString();
            }
            return entries;
        }
    }
}

/// <summary>The renderer's names and PageVisitor's names for the same five commands.</summary>
internal enum MessageKind
{
    /// <summary>
    /// Each pair shares a value, so the two names are interchangeable: None equals GetValue,
    /// Document equals SetValue, and so on.
    /// </summary>
    GetValue = 0, None = GetValue,
    SetValue = 1, Document = SetValue,
    FindElement = 2, SVG = FindElement,
    LoadTree = 3, Root = LoadTree,
    BindEvents = 4, Window = BindEvents
}

internal static class CookieScope
{
    /// <summary>
    /// Document has the same value as Collect.
    /// </summary>
    internal enum CookieFilter { Delete, Collect, Document = Collect }
}

/// <summary>State shared by the browser control, its renderer handler and the DOM visitors (one process).</summary>
internal static class BrowserRegistry
{
    internal static class GlobalScope
    {
        /// <summary>
        /// volatile so the polling loop in SendAndWait sees the renderer's write rather than a
        /// cached value.
        /// </summary>
        internal static volatile bool IsLoaded;
        /// <summary>
        /// Set by the renderer side before it sets IsLoaded, and read by EvaluateScript.
        /// </summary>
        internal static object ScriptResult;
        internal static object ElementValue;
        /// <summary>
        /// Initialize sets both WebBrowser and Browser to the same control.
        /// </summary>
        internal static Ellenor.ChromeWebBrowser WebBrowser;
        internal static Ellenor.ChromeWebBrowser Browser;
        internal static DataAccess.DatabaseHelper Database;
        internal static readonly Dictionary<int, Ellenor.Core.CwbElement> ElementsByBrowser = new Dictionary<int, Ellenor.Core.CwbElement>();

        /// <summary>The page's setValue(id, value): sends the set-value command, then reads the element's value back.</summary>
        internal static string GetScriptValue(CefBrowser browser, string id, string value)
        {
            // Both messages are sent without waiting; in the tests tx.set('q', 'z') returns "a",
            // the element's earlier text, not the new value.
            browser.SendProcessMessage(CefProcessId.Renderer, CefProcessMessage.Create(ProcessMessages.StringTable.GetString(2326) + "|" + id + "|" + value));
            browser.SendProcessMessage(CefProcessId.Renderer, CefProcessMessage.Create(ProcessMessages.StringTable.GetString(2292) + "|" + id));
            return Convert.ToString(ElementValue);
        }
    }
}

namespace Ellenor.Core
{
    public class CwbElement
    {
        public CwbElement(CefBrowser browser, string id, string tagName, string value, bool isElement, bool isEditable, bool hasChildren, string innerText, bool hasAttributes)
        {
            Id = id;
            TagName = tagName;
        }
        public List<CwbElement> ChildElements { get; } = new List<CwbElement>();
        public string TagName { get; }
        public string Id { get; }
        /// <summary>
        /// Child indexes from the root joined by a separator, for example [R]~0~0~0~1 in the tests;
        /// it is set after construction.
        /// </summary>
        public string IndexPath { get; set; }
        public Dictionary<string, string> Attributes { get; } = new Dictionary<string, string>();
    }

    public class CwbCookie
    {
        public DateTime Creation { get; set; }
        public string Domain { get; set; }
        public DateTime? Expires { get; set; }
        public bool HttpOnly { get; set; }
        public DateTime LastAccess { get; set; }
        public string Name { get; set; }
        public string Path { get; set; }
        public bool Secure { get; set; }
        public string Value { get; set; }
    }
}

// The protector's runtime hooks: no-ops.
namespace Bootstrap { internal static class Bootstrap { internal static void Initialize() { } } }
namespace Diagnostics { internal static class BootstrapHolder { internal static void Initialize() { } } }
namespace CefKeyboardForwarding { partial class KeyboardEventForwarder { static void RegisterInstance(object o) { } } }
namespace CefRenderBridge { partial class JsBridgeRenderHandler { static void RegisterInstance(object o) { } } }
namespace CefResourceDump { partial class RequestDumpHandler { static void RegisterInstance(object o) { } } }
namespace DomScraper { partial class PageVisitor { static void InitializeVisitor(object o) { } } }
namespace DataAccess { partial class DatabaseHelper { static void RegisterInstance(object o) { } } }
