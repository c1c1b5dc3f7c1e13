/*
 * Handles messages sent to the render process. Each message name is split on '|' and its first
 * piece chooses an action: walking page DOMs with DomScraper visitors, or evaluating script and
 * storing the result in BrowserRegistry.GlobalScope. When a script context is created, the handler
 * may run a screen-size script and then binds two global functions backed by
 * ScriptFunctionHandler. At WebKit start-up it registers a script extension. The control field,
 * set through SetBrowser, supplies screen size and bindings, and the constructor registers each
 * instance through RegisterInstance.
 */
using System;
using System.Windows.Forms;

using Cef3;

namespace CefRenderBridge
{
    partial class JsBridgeRenderHandler : CefRenderProcessHandler
    {
        /// <summary>
        /// The browser control; stays null until SetBrowser runs, so the uses below fail before
        /// that call.
        /// </summary>
        Ellenor.ChromeWebBrowser control;

        /// <summary>
        /// Returns true when the command matches one of the table strings and has been handled, and
        /// false otherwise, so that the message counts as unhandled.
        /// </summary>
        protected override bool OnProcessMessageReceived(CefBrowser browser, CefProcessId sourceProcess, CefProcessMessage message)
        {
            // The first piece is the command and the rest are its arguments; for example,
            // "cmd|a|b" gives the command "cmd" and the arguments "a" and "b".
            string[] parts = message.Name.Split(new char[] { '|' });
            if (parts.Length == 0)
            {
                return false;
            }
            string command = parts[0];
            if (command == ProcessMessages.StringTable.GetString(2292))
            {
                string selector = parts[1];
                // Every frame found by identifier gets its own visitor, and the main frame is
                // visited once more after the loop, in addition to any visit it gets inside it.
                long[] frameIds = browser.GetFrameIdentifiers();
                foreach (long frameId in frameIds)
                {
                    CefFrame frame = browser.GetFrame(frameId);
                    if (frame != null)
                    {
                        frame.VisitDom(new DomScraper.PageVisitor(browser, MessageKind.None, selector));
                    }
                }
                browser.GetMainFrame().VisitDom(new DomScraper.PageVisitor(browser, MessageKind.None, selector));
                return true;
            }
            else if (command == ProcessMessages.StringTable.GetString(2326))
            {
                // This is the two-argument form. Frames in the loop are visited with
                // MessageKind.None, while the extra main-frame visit after the loop uses
                // MessageKind.Document.
                string first = parts[1],
                       second = parts[2];
                long[] frameIds = browser.GetFrameIdentifiers();
                foreach (long frameId in frameIds)
                {
                    CefFrame frame = browser.GetFrame(frameId);
                    if (frame != null)
                    {
                        frame.VisitDom(new DomScraper.PageVisitor(browser, MessageKind.None, first, second));
                    }
                }
                browser.GetMainFrame().VisitDom(new DomScraper.PageVisitor(browser, MessageKind.Document, first, second));
                return true;
            }
            else if (command == ProcessMessages.StringTable.GetString(2360))
            {
                CefV8Value result;
                CefV8Exception exception;
                // The script is everything after the command's '|', so a '|' inside it is kept.
                browser.GetMainFrame().V8Context.TryEval(message.Name.Substring(command.Length + 1), out result, out exception);
                // Cleared before the type checks, so a value of any type not tested below, such as
                // an object or array, leaves null rather than an earlier script's result.
                BrowserRegistry.GlobalScope.ScriptResult = null;
                // A script that throws leaves result null: the reply is null, and IsLoaded is set.
                if (result == null)
                {
                    BrowserRegistry.GlobalScope.IsLoaded = true;
                    return true;
                }
                // The checks are separate ifs, so when more than one is true the last match wins;
                // a value reporting both IsInt and IsDouble ends up stored as a double.
                if (result.IsString)
                {
                    BrowserRegistry.GlobalScope.ScriptResult = result.GetStringValue();
                }
                if (result.IsInt)
                {
                    BrowserRegistry.GlobalScope.ScriptResult = result.GetIntValue();
                }
                if (result.IsDouble)
                {
                    BrowserRegistry.GlobalScope.ScriptResult = result.GetDoubleValue();
                }
                if (result.IsBool)
                {
                    BrowserRegistry.GlobalScope.ScriptResult = result.GetBoolValue();
                }
                if (result.IsDate)
                {
                    BrowserRegistry.GlobalScope.ScriptResult = result.GetDateValue();
                }
                // Set only after ScriptResult has its final value, so code that waits on IsLoaded
                // finds the result already in place.
                BrowserRegistry.GlobalScope.IsLoaded = true;
                return true;
            }
            else if (command == ProcessMessages.StringTable.GetString(2392))
            {
                // Two pieces give Window. Any third piece, whatever its content, switches to SVG.
                MessageKind kind = MessageKind.Window;
                if (parts.Length > 2)
                {
                    kind = MessageKind.SVG;
                }
                string bindingName = parts[1];
                long[] frameIds = browser.GetFrameIdentifiers();
                foreach (long frameId in frameIds)
                {
                    CefFrame frame = browser.GetFrame(frameId);
                    if (frame != null)
                    {
                        // The binding is looked up from control again for each frame and for the
                        // main frame.
                        frame.VisitDom(new DomScraper.PageVisitor(browser, kind, control.GetBinding(bindingName)));
                    }
                }
                browser.GetMainFrame().VisitDom(new DomScraper.PageVisitor(browser, kind, control.GetBinding(bindingName)));
                return true;
            }
            else if (command == ProcessMessages.StringTable.GetString(2424))
            {
                // Only the main frame is visited here, with MessageKind.Root and an empty string
                // argument.
                browser.GetMainFrame().VisitDom(new DomScraper.PageVisitor(browser, MessageKind.Root, ""));
                return true;
            }
            return false;
        }

        protected override void OnContextCreated(CefBrowser browser, CefFrame frame, CefV8Context context)
        {
            // The script runs only when both sizes are positive; the height goes in before the
            // width, between three table strings.
            int first = control.ScreenWidth;
            int second = control.ScreenHeight;
            if (first > 0 && second > 0)
            {
                string script = string.Concat(new object[]
                {
                    ProcessMessages.StringTable.GetString(3368),
                    second,
                    ProcessMessages.StringTable.GetString(3540),
                    first,
                    ProcessMessages.StringTable.GetString(3728)
                });
                frame.ExecuteJavaScript(script, frame.Url, 0);
            }
            CefV8Value global = context.GetGlobal();
            // The same table string names both the function and the global property, so script
            // calls it by that name. Each function gets its own ScriptFunctionHandler bound to
            // this browser.
            CefV8Value function = CefV8Value.CreateFunction(ProcessMessages.StringTable.GetString(2164), new ScriptFunctionHandler(browser));
            global.SetValue(ProcessMessages.StringTable.GetString(2164), function, CefV8PropertyAttribute.None);
            function = CefV8Value.CreateFunction(ProcessMessages.StringTable.GetString(2264), new ScriptFunctionHandler(browser));
            global.SetValue(ProcessMessages.StringTable.GetString(2264), function, CefV8PropertyAttribute.None);
            base.OnContextCreated(browser, frame, context);
        }

        protected override CefLoadHandler GetLoadHandler()
        {
            return base.GetLoadHandler();
        }

        protected override void OnWebKitInitialized()
        {
            // The engine takes extensions only here, before any script context exists. No browser
            // exists yet either, so the handler serves whichever browser the control holds.
            CefRuntime.RegisterExtension(ProcessMessages.StringTable.GetString(3344), ProcessMessages.StringTable.GetString(2456), new ScriptFunctionHandler(null));
            base.OnWebKitInitialized();
        }

        protected override void OnBrowserCreated(CefBrowser browser)
        {
            base.OnBrowserCreated(browser);
        }

        /// <summary>
        /// Returns whatever the base decides; no navigation is filtered here.
        /// </summary>
        protected override bool OnBeforeNavigation(CefBrowser browser, CefFrame frame, CefRequest request, CefNavigationType navigationType, bool isRedirect)
        {
            return base.OnBeforeNavigation(browser, frame, request, navigationType, isRedirect);
        }
        /// <summary>
        /// Replaces any earlier control, so later messages and contexts use the new one.
        /// </summary>
        public void SetBrowser(Ellenor.ChromeWebBrowser control)
        {
            this.control = control;
        }
        /// <summary>
        /// Each new handler registers itself through RegisterInstance when it is constructed.
        /// </summary>
        public JsBridgeRenderHandler()
        {
            RegisterInstance(this);
        }
    }
}
