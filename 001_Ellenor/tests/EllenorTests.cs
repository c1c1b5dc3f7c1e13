using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Cef3;
using Ellenor.Core;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Ellenor.Tests
{
    /// <summary>Writes an invented Ellenor.strings beside the assembly before the first lookup; removes it at the end.</summary>
    public sealed class StringsFile : IDisposable
    {
        static readonly string[] entries =
        {
            "0\t/", "6\t.db", "16\tT", "28\t[V]", "34\t(", "40\t'", "46\t:", "56\t,", "62\t)", "68\t[/V]", "74\t[T]", "82\t[/T]",
            "2144\tR", "2150\t.", "2156\tid", "2028\tvalue", "2424\t[TREE]",
            "3750\t<D>", "3766\t#{0};", "3870\tM{0};", "3898\tU{0};", "3920\tH:", "3940\t{0}={1};", "3962\t</D>",
            "3980\ttext/x", "4002\tOK", "4052\tX-H", "4082\t1",
        };
        readonly string path = Path.Combine(Path.GetDirectoryName(typeof(ProcessMessages.StringTable).Assembly.Location), "Ellenor.strings");
        public StringsFile() { File.WriteAllLines(path, entries); }
        public void Dispose() { File.Delete(path); }
    }

    [CollectionDefinition("Ellenor")]
    public class EllenorCollection : ICollectionFixture<StringsFile> { }

    [Collection("Ellenor")]
    public class EllenorTests
    {
        static DataAccess.DatabaseHelper OpenDatabase(string name)
        {
            var db = new DataAccess.DatabaseHelper();
            db.InitializeDatabase(name);
            Assert.Equal(0, db.ExecuteUpdate("CREATE TABLE t(a INTEGER, b TEXT)"));
            Assert.Equal(2, db.ExecuteUpdate("INSERT INTO t VALUES(1, 'x'), (2, 'y')"));
            return db;
        }

        [Fact]
        public void ExecuteUpdate_ReturnsAffectedRows_AndReopeningKeepsTheFile()
        {
            string name = "ellenor_" + Guid.NewGuid().ToString("N");
            var db = OpenDatabase(name);
            try
            {
                db.InitializeDatabase(name);
                Assert.Equal(2, db.ExecuteUpdate("UPDATE t SET b = 'z'"));
            }
            finally
            {
                db.CloseIfOpen();
                File.Delete(Path.Combine(Directory.GetCurrentDirectory(), name + ".db"));
            }
        }

        [Fact]
        public void BuildInsertScript_JoinsRowsAndColumnsWithTheTableStrings()
        {
            string name = "ellenor_" + Guid.NewGuid().ToString("N");
            var db = OpenDatabase(name);
            try
            {
                Assert.Equal("[T]T[/T][V]('a:1','b:x'),('a:2','b:y')[/V])", db.BuildInsertScript("SELECT a, b FROM t ORDER BY a"));
                Assert.Equal("[T]T[/T][V][/V])", db.BuildInsertScript("SELECT a FROM t WHERE a > 5"));
            }
            finally
            {
                db.CloseIfOpen();
                File.Delete(Path.Combine(Directory.GetCurrentDirectory(), name + ".db"));
            }
        }

        sealed class App : CefApp
        {
            readonly CefRenderProcessHandler handler;
            public App(CefRenderProcessHandler handler) { this.handler = handler; }
            protected override CefRenderProcessHandler GetRenderProcessHandler() { return handler; }
        }

        [Fact]
        public void TreeCommand_BuildsIndexedElements_ThatTheDocumentSearches()
        {
            var renderer = new CefRenderBridge.JsBridgeRenderHandler();
            renderer.SetBrowser(new ChromeWebBrowser());
            CefRuntime.Initialize(new CefSettings { SingleProcess = true }, new App(renderer));
            CefBrowser browser = CefBrowserHost.CreateBrowserSync(IntPtr.Zero, null, null);
            browser.GetMainFrame().LoadString("<html><body><div id=\"a\"><p>x</p><p id=\"B\" class=\"k\">y</p></div><input id=\"c\" value=\"v\"></body></html>", "http://t/");

            Assert.True(browser.SendProcessMessage(CefProcessId.Renderer, CefProcessMessage.Create("[TREE]")));
            Assert.True(BrowserRegistry.GlobalScope.IsLoaded);
            var doc = new CwbDocument(browser) { Root = BrowserRegistry.GlobalScope.ElementsByBrowser[browser.Identifier] };

            Assert.Equal("R", doc.Root.IndexPath);
            Assert.Equal(new[] { "R.0.0.0.0", "R.0.0.0.1" }, doc.GetElementsByTagName("p").Select(e => e.IndexPath));
            CwbElement b = doc.GetElementById("b");
            Assert.Equal("R.0.0.0.1", b.IndexPath);
            Assert.Equal("k", b.Attributes["class"]);
            Assert.Equal("R.0.0.1", doc.GetElementById("c").IndexPath);
            Assert.Null(doc.GetElementById("none"));
        }

        [Fact]
        public void RequestDumpPage_IsReadInChunks_UpToItsByteLength()
        {
            var handler = new CefResourceDump.RequestDumpHandler();
            CefRequest request = CefRequest.Create();
            request.Method = "POST";
            request.Url = "http://x/é";
            request.SetHeaderMap(new NameValueCollection { { "A", "1" }, { "A", "2" } });
            var callback = new CefCallback();
            Assert.True(handler.InvokeProcessRequest(request, callback));
            Assert.True(callback.IsContinued);

            var response = new CefResponse();
            handler.InvokeGetResponseHeaders(response, out long length, out string redirect);
            Assert.Equal(new object[] { "text/x", 200, "OK", "1", null }, new object[] { response.MimeType, response.Status, response.StatusText, response.GetHeaderMap()["x-h"], redirect });

            var data = new MemoryStream();
            var chunks = new List<int>();
            while (handler.InvokeReadResponse(data, 7, out int read, callback)) chunks.Add(read);
            Assert.Equal(length, data.Length);
            Assert.All(chunks.Take(chunks.Count - 1), n => Assert.Equal(7, n));
            string nl = Environment.NewLine;
            Assert.Equal("<D>#N;MPOST;Uhttp://x/é;" + nl + "H:" + nl + "A=1;A=2;" + nl + "</D>", Regex.Replace(Encoding.UTF8.GetString(data.ToArray()), "#\\d+;", "#N;"));
        }
    }
}
