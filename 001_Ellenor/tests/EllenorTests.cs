/*
 * Runs the control end to end under xUnit, each test hosting it on a shown Form, against an
 * Ellenor.strings file that the shared fixture writes first. The string table is loaded only once
 * per process and GlobalScope is static, so parallel runs are turned off and every test shares one
 * collection and one fixture. The fixture gives each command and marker a short bracketed text, so
 * the assertions can spell out the exact strings the renderer and the handlers build.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Cef3;
using Ellenor.Core;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Ellenor.Tests
{
    /// <summary>Writes an invented Ellenor.strings beside the assembly before the first lookup; removes it at the end.</summary>
    public sealed class StringsFile : IDisposable
    {
        /// <summary>
        /// Each line is id, TAB, text, the format StringTable.Load parses; 2292, 2326, 2360 and
        /// 2392 are the get, set, eval and bind commands the control sends, and the others are read
        /// by the renderer, visitor and handler classes.
        /// </summary>
        static readonly string[] entries =
        {
            "0\t/[", "6\t]", "16\tT", "28\t[V]", "34\t[(]", "46\t[:]", "56\t[,]", "62\t[)]", "68\t[/V]", "74\t[T]", "82\t[/T]",
            "2144\t[R]", "2150\t~", "2156\tdata-k", "2028\tdata-v", "2014\tx-in", "2002\t[=]", "2008\t[;]",
            "2292\t[get]", "2326\t[set]", "2360\t[eval]", "2392\t[bind]", "2424\t[TREE]", "2164\tfnA", "2264\tfnB",
            "3368\tvar t_sz='[", "3540\t][", "3728\t]';", "3344\t[ext]",
            "2456\tvar tx={open:function(n){native function backupElement();return backupElement(n);},run:function(s){native function createHashString();return createHashString(s);},"
                + "dump:function(s){native function callBackElement();return callBackElement(s);},close:function(){native function showWarning();return showWarning();},"
                + "set:function(i,v){native function setValue();return setValue(i,v);},quit:function(){native function getValue();return getValue();}};",
            "3750\t[D]", "3766\t[#{0}]", "3870\t[M{0}]", "3898\t[U{0}]", "3920\t[H]", "3940\t[{0}|{1}]", "3962\t[/D]",
            "3980\t[m]", "4002\t[ok]", "4052\t[h]", "4082\t[1]",
        };
        /// <summary>
        /// This is the same folder StringTable reads from, so the fixture must be built before any
        /// GetString call in the process.
        /// </summary>
        readonly string path = Path.Combine(Path.GetDirectoryName(typeof(ProcessMessages.StringTable).Assembly.Location), "Ellenor.strings");
        public StringsFile() { File.WriteAllLines(path, entries); }
        /// <summary>
        /// Deleting the file does not clear a table that has already been loaded.
        /// </summary>
        public void Dispose() { File.Delete(path); }
    }

    /// <summary>
    /// Every test class in the "Ellenor" collection shares one StringsFile instance, created before
    /// the first of them runs.
    /// </summary>
    [CollectionDefinition("Ellenor")]
    public class EllenorCollection : ICollectionFixture<StringsFile> { }

    /// <summary>Each test hosts the control on a Form, as the program does, and closes the form at the end.</summary>
    [Collection("Ellenor")]
    public class EllenorTests
    {
        /// <summary>
        /// beforeShow runs before Initialize, so values such as the screen size are in place when
        /// the renderer starts; setting Parent and showing the form creates the handle, which
        /// creates the browser through OnHandleCreated.
        /// </summary>
        static ChromeWebBrowser Open(string html, Action<ChromeWebBrowser> beforeShow = null)
        {
            var browser = new ChromeWebBrowser();
            var form = new Form();
            beforeShow?.Invoke(browser);
            browser.Initialize(new CSharpBrowserSettings());
            browser.Parent = form;
            form.Show();
            if (html != null) browser.LoadHtml(html, "http://t/p");
            return browser;
        }

        /// <summary>
        /// Disposing the form also disposes the control it contains.
        /// </summary>
        static void Close(ChromeWebBrowser browser) { browser.FindForm().Dispose(); }

        [Fact]
        public void SetElementValue_WritesAnAttribute_GetElementValue_ReadsInnerText()
        {
            var browser = Open("<input id=\"q\"><x-in id=\"v\">in</x-in><p id=\"t\">text</p>");
            browser.SetElementValue("q", "new");
            // SetElementValue writes the attribute named by entry 2028, data-v, rather than
            // changing the input's text.
            Assert.Equal("new", browser.GetDocument().GetElementsByTagName("input").Single().Attributes["data-v"]);
            // The p element gives its text; the x-in element, named by entry 2014, and an unknown
            // id both give "".
            Assert.Equal(new[] { "text", "", "" }, new[] { "t", "v", "none" }.Select(browser.GetElementValue));
            Close(browser);
        }

        [Fact]
        public void BoundElementListener_IsCalledForEachClickFromPageScript_AnUnboundElementCallsNothing()
        {
            var browser = Open("<div><p id=\"p\">x</p><b id=\"o\">y</b></div>");
            var senders = new List<object>();
            // True only if the renderer answers the bind command within 5 s.
            Assert.True(browser.BindElementListener("click", "[R]~0~0", (s, e) => senders.Add(s)));
            browser.ExecuteScript("document.getElementById('p').click(); document.getElementById('o').click(); document.getElementById('p').click()");
            // Two clicks on p and none on b: only the bound element reaches the listener, once per
            // click.
            Assert.Equal(new[] { "P", "P" }, senders.Select(s => ((CefDomNode)s).ElementTagName));
            Close(browser);
        }

        [Fact]
        public void EvaluateScript_ReturnsItsValue_RunsTheSizingScript_AndGivesNullWhenScriptFails()
        {
            // The screen size is set through beforeShow, so it is already in place before
            // Initialize.
            var browser = Open("<p>x</p>", b => b.SetScreenSize(1027, 768));
            Assert.Equal(42.0, browser.EvaluateScript("6*7"));
            // 6 | 1 is a bitwise OR, 110 | 001 = 111 = 7; 6 > 100 is false, so || yields
            // 'fallback'.
            Assert.Equal(new object[] { 7.0, "fallback" }, new[] { browser.EvaluateScript("6 | 1"), browser.EvaluateScript("6 > 100 || 'fallback'") });
            // The sizing script built from entries 3368, 3540 and 3728 puts the height first:
            // [768][1027].
            Assert.Equal("[768][1027]", browser.EvaluateScript("t_sz"));
            // Entries 2164 and 2264 name fnA and fnB, which the page has defined as functions.
            Assert.Equal("function function", browser.EvaluateScript("typeof fnA + ' ' + typeof fnB"));
            browser.ExecuteScript("var later = 'set'");
            // A variable set by ExecuteScript can be read by a later EvaluateScript in the same
            // frame.
            Assert.Equal("set", browser.EvaluateScript("later"));
            // A failing script answers at once, not after the 5 s wait for a reply.
            var watch = System.Diagnostics.Stopwatch.StartNew();
            Assert.Null(browser.EvaluateScript("nothing.here"));
            // Four seconds leaves a second of slack under SendAndWait's 5 s limit.
            Assert.True(watch.Elapsed < TimeSpan.FromSeconds(4));
            Close(browser);
        }

        [Fact]
        public void FilePage_LoadsItsSource_RaisesDocumentCompleted_AndItsTreeIsSearched()
        {
            string file = Path.GetTempFileName();
            File.WriteAllText(file, "<html><body><div data-k=\"a\"><p>x</p><p data-k=\"B\" class=\"k\">y</p></div></body></html>");
            var browser = Open(null);
            int completed = 0;
            browser.DocumentCompleted += (s, e) => completed++;
            browser.Navigate(new Uri(file).AbsoluteUri);
            // Nothing has been raised when Navigate returns; the load-end callback comes only once
            // the message loop runs.
            Assert.Equal(0, completed);
            Application.DoEvents();
            // Exactly one raise, for the main frame's load end.
            Assert.Equal(1, completed);
            // The page source comes back exactly as the file was written.
            Assert.Equal(File.ReadAllText(file), browser.GetPageSource());

            CwbDocument doc = browser.GetDocument();
            Assert.Equal("[R]", doc.Root.IndexPath);
            // Paths are child indexes taken from the root and joined by ~, entry 2150.
            Assert.Equal(new[] { "[R]~0~0~0~0", "[R]~0~0~0~1" }, doc.GetElementsByTagName("p").Select(e => e.IndexPath));
            // The id "b" matches data-k="B", entry 2156, so this lookup ignores case.
            CwbElement b = doc.GetElementById("b");
            Assert.Equal("[R]~0~0~0~1", b.IndexPath);
            Assert.Equal("k", b.Attributes["class"]);
            // An id that matches nothing gives null.
            Assert.Null(doc.GetElementById("none"));
            Close(browser);
            File.Delete(file);
        }

        [Fact]
        public void DocumentCookies_AreCollected_ThenDeletedByTheDeleteFilter()
        {
            var browser = Open("<p>x</p>");
            CefCookieManager cookies = CefCookieManager.GetGlobal(null);
            cookies.SetCookie("http://t/", new CefCookie { Name = "k", Value = "v" });
            cookies.SetCookie("http://other/", new CefCookie { Name = "o", Value = "w" });
            CwbDocument doc = browser.GetDocument();
            // Each cookie is written as name, [=], value, [;], using entries 2002 and 2008.
            Assert.Equal("k[=]v[;]", doc.Cookie);
            Assert.Equal("t", doc.Cookies.Single().Domain);

            // The Delete filter removes each cookie it visits; passing true includes HTTP-only
            // cookies as well.
            cookies.VisitUrlCookies("http://t/p", true, new CookieExport.CookieCollector(CookieScope.CookieFilter.Delete, doc));
            Assert.Empty(browser.GetDocument().Cookies);
            cookies.VisitAllCookies(new CookieExport.CookieCollector(CookieScope.CookieFilter.Delete, doc));
            Close(browser);
        }

        [Fact]
        public void RawKeyDown_RaisesBrowserKeyDown_WithEachModifierItCarries()
        {
            var browser = Open("<p>x</p>");
            var seen = new List<BrowserKeyDownEventArgs>();
            browser.BrowserKeyDown += (s, e) => seen.Add(e);
            CefBrowserHost host = browser.cefBrowser.GetHost();
            host.SendKeyEvent(new CefKeyEvent { EventType = CefKeyEventType.RawKeyDown, Modifiers = CefEventFlags.ControlDown, WindowsKeyCode = 65, Character = 'a', FocusOnEditableField = true });
            // A Char event is not a RawKeyDown, so no BrowserKeyDown is raised for it.
            host.SendKeyEvent(new CefKeyEvent { EventType = CefKeyEventType.Char, WindowsKeyCode = 65 });
            host.SendKeyEvent(new CefKeyEvent { EventType = CefKeyEventType.RawKeyDown, Modifiers = CefEventFlags.ControlDown | CefEventFlags.ShiftDown, WindowsKeyCode = 66 });

            Assert.Equal(2, seen.Count);
            // WindowsKeyCode 65 casts to Keys.A, and the character and the editable-field flag are
            // carried over unchanged.
            Assert.Equal(new object[] { false, true, false, true, Keys.A, 'a' }, new object[] { seen[0].Alt, seen[0].Ctrl, seen[0].Shift, seen[0].FocusOnEditableField, seen[0].KeyCode, seen[0].Key });
            // The flags map one to one: ControlDown becomes Ctrl and ShiftDown becomes Shift, with
            // Alt left false.
            Assert.Equal(new[] { false, true, true }, new[] { seen[1].Alt, seen[1].Ctrl, seen[1].Shift });
            Close(browser);
        }

        [Fact]
        public void ContextMenuCommand_ClicksTheControlsMenuItem()
        {
            var browser = Open("<p>x</p>");
            string clicked = null;
            // The control's WinForms ContextMenu supplies the items that CEF shows.
            browser.ContextMenu = new ContextMenu(new[] { new MenuItem("One", (s, e) => clicked = "One"), new MenuItem("-"), new MenuItem("Two", (s, e) => clicked = "Two") });
            CefMenuModel model = browser.cefBrowser.GetHost().ShowContextMenu();
            // The "-" separator appears as an entry with an empty label.
            Assert.Equal(new[] { "One", "", "Two" }, Enumerable.Range(0, model.Count).Select(model.GetLabelAt));
            // Running the command at index 2 fires the Click handler of the item labelled Two.
            browser.cefBrowser.GetHost().RunContextMenuCommand(model.GetCommandIdAt(2));
            Assert.Equal("Two", clicked);
            Close(browser);
        }

        [Fact]
        public void FileDownload_RaisesStartedAndUpdated_UntilComplete()
        {
            string source = Path.GetTempFileName();
            File.WriteAllText(source, "12345");
            var browser = Open("<p>x</p>");
            int started = 0;
            var updates = new List<DownloadEventArgs>();
            browser.BeforeDownload += (s, e) => started++;
            browser.DownloadUpdated += (s, e) => updates.Add(e);
            // The download is saved in the current directory under the source file's name, which
            // is the path checked below.
            browser.cefBrowser.GetHost().StartDownload(new Uri(source).AbsoluteUri);

            string saved = Path.Combine(Directory.GetCurrentDirectory(), Path.GetFileName(source));
            Assert.Equal(1, started);
            // Two updates: the first while in progress, the second once finished.
            Assert.Equal(new[] { true, false }, updates.Select(u => u.IsInProgress));
            // All 5 of 5 bytes received gives 100 percent and IsComplete.
            Assert.Equal(new object[] { 5L, 5L, 100, true }, new object[] { updates[1].TotalBytes, updates[1].ReceivedBytes, updates[1].PercentComplete, updates[1].IsComplete });
            Assert.Equal("12345", File.ReadAllText(saved));
            Close(browser);
            File.Delete(saved);
            File.Delete(source);
        }

        [Fact]
        public void DumpSchemePage_ShowsTheRequest_WithEveryValueOfAHeader()
        {
            var browser = Open(null);
            CefRequest request = CefRequest.Create();
            // The é in the path must come back as é in the echoed URL.
            request.Url = ChromeWebBrowser.DumpScheme + "://x/é";
            // Two values under one header name, to check that both are listed.
            request.SetHeaderMap(new NameValueCollection { { "A", "1" }, { "A", "2" } });
            browser.cefBrowser.GetMainFrame().LoadRequest(request);
            string nl = Environment.NewLine;
            // The number after # differs from request to request, so it is masked before
            // comparing; the rest is method, URL, a line break, [H], each header as name|value, a
            // line break, then [/D].
            Assert.Equal("[D][#N][MGET][Udump://x/é]" + nl + "[H]" + nl + "[A|1][A|2]" + nl + "[/D]", Regex.Replace(browser.GetPageSource(), "#\\d+", "#N"));
            Close(browser);
        }

        [Fact]
        public void PageScript_BacksUpToADatabase_RunsSql_AndReadsItBackAsInsertScript()
        {
            // A unique name keeps files from earlier runs from interfering.
            string name = "ellenor_" + Guid.NewGuid().ToString("N");
            var browser = Open("<p id=\"q\" role=\"textbox\">a</p>");
            try
            {
                // tx.open and tx.run call native functions declared in entry 2456; the assertion
                // expects 2 after the two-row INSERT.
                Assert.Equal(2.0, browser.EvaluateScript("tx.open('" + name + "'); tx.run('CREATE TABLE t(a INTEGER, b TEXT)'); tx.run(\"INSERT INTO t VALUES(1, 'x'), (2, 'y')\")"));
                // After closing and reopening, the rows are still there; tx.dump returns a [T]
                // block, then each row as (column[:]value, ...) inside [V]...[/V].
                Assert.Equal("[T]T[/T][V][(]a[:]1[,]b[:]x[)][,][(]a[:]2[,]b[:]y[)][/V][)]", browser.EvaluateScript("tx.close(); tx.open('" + name + "'); tx.dump('SELECT a, b FROM t ORDER BY a')"));
                // A query that matches no rows gives an empty [V][/V] block.
                Assert.Equal("[T]T[/T][V][/V][)]", browser.EvaluateScript("tx.dump('SELECT a FROM t WHERE a > 5')"));
                // tx.set returns the element's text from before the change.
                Assert.Equal("a", browser.EvaluateScript("tx.set('q', 'z')"));
                // tx.quit returns "ok" and closes the browser, which leaves cefBrowser null.
                Assert.Equal("ok", browser.EvaluateScript("tx.close(); tx.quit()"));
                Assert.Null(browser.cefBrowser);
            }
            finally
            {
                // The database is closed even when an assertion failed, so its file can be
                // deleted.
                BrowserRegistry.GlobalScope.Database.CloseIfOpen();
                Close(browser);
                // The database file sits in the current directory, named by the database name in
                // brackets.
                File.Delete(Path.Combine(Directory.GetCurrentDirectory(), "[" + name + "]"));
            }
        }
    }
}
