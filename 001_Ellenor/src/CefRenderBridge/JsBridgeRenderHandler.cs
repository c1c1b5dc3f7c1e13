using System;
using System.Windows.Forms;

using Cef3;

namespace CefRenderBridge
{
    partial class JsBridgeRenderHandler : CefRenderProcessHandler
    {
        /// <summary>
        /// Held as object and cast to Ellenor.ChromeWebBrowser at each use; stays null until
        /// SetBrowser runs, so the casts below fail before that call.
        /// </summary>
        object browser;

        protected override bool OnProcessMessageReceived(global::Cef3.CefBrowser e, global::Cef3.CefProcessId h, global::Cef3.CefProcessMessage o)
        {
            // The message name carries the command and its arguments joined by '|'; parts[1] and
            // parts[2] are read without a length check, so a name with too few fields throws.
            string[] parts = ((string)o.Name).Split(new char[] { '|' });
            // Split always returns at least one element, so this branch never runs; an empty name
            // yields one empty command that matches nothing and falls through to false.
            if (parts.Length == 0)
            {
                return false;
            }
            string command = parts[0];
            if (command == (string)ProcessMessages.StringTable.CXBQFN4CDs(2292))
            {
                string selector = parts[1];
                long[] frameIds = e.GetFrameIdentifiers();
                foreach (long frameId in frameIds)
                {
                    CefFrame frame = e.GetFrame(frameId);
                    if (frame != null)
                    {
                        frame.VisitDom(new DomScraper.PageVisitor(e, MessageKind.None, selector));
                    }
                }
                // The main frame is visited again after the loop, so if GetFrameIdentifiers
                // includes it, its DOM is scanned twice.
                e.GetMainFrame().VisitDom(new DomScraper.PageVisitor(e, MessageKind.None, selector));
                return true;
            }
            else if (command == (string)ProcessMessages.StringTable.CXBQFN4CDs(2326))
            {
                string first = parts[1],
                       second = parts[2];
                long[] frameIds = e.GetFrameIdentifiers();
                foreach (long frameId in frameIds)
                {
                    CefFrame frame = e.GetFrame(frameId);
                    if (frame != null)
                    {
                        frame.VisitDom(new DomScraper.PageVisitor(e, MessageKind.None, first, second));
                    }
                }
                // Only the main-frame pass uses MessageKind.Document; the per-frame passes above
                // use MessageKind.None with the same two arguments.
                e.GetMainFrame().VisitDom(new DomScraper.PageVisitor(e, MessageKind.Document, first, second));
                return true;
            }
            else if (command == (string)ProcessMessages.StringTable.CXBQFN4CDs(2360))
            {
                CefV8Value result;
                CefV8Exception exception;
                // The script is everything after the command's '|', so a '|' inside it is kept.
                e.GetMainFrame().V8Context.TryEval(((string)o.Name).Substring(command.Length + 1), out result, out exception);
                // Cleared first so a value of a type tested below none of these checks leaves null
                // rather than the previous result.
                BrowserRegistry.GlobalScope.VjLktiBur0 = null;
                // A script that throws leaves result null: the reply is null, and IsLoaded is set.
                if (result == null)
                {
                    BrowserRegistry.GlobalScope.IsLoaded = true;
                    return true;
                }
                if (result.IsString)
                {
                    BrowserRegistry.GlobalScope.VjLktiBur0 = result.GetStringValue();
                }
                if (result.IsInt)
                {
                    BrowserRegistry.GlobalScope.VjLktiBur0 = result.GetIntValue();
                }
                // Checks run in order and later matches overwrite earlier ones; a value that is
                // both int and double ends up stored as a double.
                if (result.IsDouble)
                {
                    BrowserRegistry.GlobalScope.VjLktiBur0 = result.GetDoubleValue();
                }
                if (result.IsBool)
                {
                    BrowserRegistry.GlobalScope.VjLktiBur0 = result.GetBoolValue();
                }
                if (result.IsDate)
                {
                    BrowserRegistry.GlobalScope.VjLktiBur0 = result.GetDateValue();
                }
                // Set after the value is stored, so anything waiting on IsLoaded sees the finished
                // result.
                BrowserRegistry.GlobalScope.IsLoaded = true;
                return true;
            }
            else if (command == (string)ProcessMessages.StringTable.CXBQFN4CDs(2392))
            {
                MessageKind kind = MessageKind.Window;
                // Any third field switches the kind to SVG, whatever its content.
                if (parts.Length > 2)
                {
                    kind = MessageKind.SVG;
                }
                string bindingName = parts[1];
                long[] frameIds = e.GetFrameIdentifiers();
                foreach (long frameId in frameIds)
                {
                    CefFrame frame = e.GetFrame(frameId);
                    if (frame != null)
                    {
                        // The binding is looked up again for every frame, so each visitor gets its
                        // own lookup result.
                        frame.VisitDom(new DomScraper.PageVisitor(e, kind, (ListenerBinding)((Ellenor.ChromeWebBrowser)browser).u6NNW8i03(bindingName)));
                    }
                }
                e.GetMainFrame().VisitDom(new DomScraper.PageVisitor(e, kind, (ListenerBinding)((Ellenor.ChromeWebBrowser)browser).u6NNW8i03(bindingName)));
                return true;
            }
            else if (command == (string)ProcessMessages.StringTable.CXBQFN4CDs(2424))
            {
                e.GetMainFrame().VisitDom(new DomScraper.PageVisitor(e, MessageKind.Root, ""));
                return true;
            }
            return false;
        }

        protected override void OnContextCreated(global::Cef3.CefBrowser e, global::Cef3.CefFrame h, global::Cef3.CefV8Context o)
        {
            int first = ((Ellenor.ChromeWebBrowser)browser).aKYrOwiTc;
            int second = ((Ellenor.ChromeWebBrowser)browser).DpRd8Rb2o;
            // The sizing script is built and run only when both values are positive; a zero or
            // negative value skips it. The second value is spliced in before the first.
            if (first > 0 && second > 0)
            {
                string script = string.Concat(new object[]
                {
                    ProcessMessages.StringTable.CXBQFN4CDs(3368),
                    second,
                    ProcessMessages.StringTable.CXBQFN4CDs(3540),
                    first,
                    ProcessMessages.StringTable.CXBQFN4CDs(3728)
                });
                h.ExecuteJavaScript(script, h.Url, 0);
            }
            CefV8Value global = o.GetGlobal();
            // Each global function gets its own ScriptFunctionHandler bound to this browser,
            // separate from the extension's handler.
            Cef3.CefV8Value function = CefV8Value.CreateFunction((string)ProcessMessages.StringTable.CXBQFN4CDs(2164), new ScriptFunctionHandler(e));
            global.SetValue((string)ProcessMessages.StringTable.CXBQFN4CDs(2164), function, CefV8PropertyAttribute.None);
            function = CefV8Value.CreateFunction((string)ProcessMessages.StringTable.CXBQFN4CDs(2264), new ScriptFunctionHandler(e));
            global.SetValue((string)ProcessMessages.StringTable.CXBQFN4CDs(2264), function, CefV8PropertyAttribute.None);
            base.OnContextCreated(e, h, o);
        }

        protected override CefLoadHandler GetLoadHandler()
        {
            return base.GetLoadHandler();
        }

        protected override void OnWebKitInitialized()
        {
            string extensionCode;
            CefV8Handler extensionHandler;
            extensionCode = (string)ProcessMessages.StringTable.CXBQFN4CDs(2456);
            // The engine takes extensions only here, before any script context exists. No browser
            // exists yet either, so the handler serves whichever browser the control holds.
            extensionHandler = new ScriptFunctionHandler(null);
            CefRuntime.RegisterExtension((string)ProcessMessages.StringTable.CXBQFN4CDs(3344), extensionCode, extensionHandler);
            base.OnWebKitInitialized();
        }

        protected override void OnBrowserCreated(global::Cef3.CefBrowser e)
        {
            base.OnBrowserCreated(e);
        }

        protected override bool OnBeforeNavigation(global::Cef3.CefBrowser e, global::Cef3.CefFrame h, global::Cef3.CefRequest o, global::Cef3.CefNavigationType u, bool v)
        {
            return base.OnBeforeNavigation(e, h, o, u, v);
        }
        public void SetBrowser(Ellenor.ChromeWebBrowser e)
        {
            this.browser = e;
        }
        public JsBridgeRenderHandler()
        {
            h7Fux74Smv75JtxjC21(this);
        }
    }
}
