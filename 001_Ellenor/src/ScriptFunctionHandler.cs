/*
 * Runs native code for JavaScript functions by name. Each recognized name reads its string
 * arguments, calls into BrowserRegistry.GlobalScope (its browser or its Database), and returns a
 * V8 string or integer. Unrecognized names return false.
 */
using System;
using Cef3;
using Ellenor;

internal class ScriptFunctionHandler : CefV8Handler
{
    private CefBrowser m_Browser;

    public ScriptFunctionHandler(CefBrowser Browser)
    {
        m_Browser = Browser;
    }

    protected override bool Execute(string name, CefV8Value obj, CefV8Value[] arguments, out CefV8Value retval, out string exception)
    {
        retval = null;
        exception = null;

        switch (name)
        {
            // The name "getValue" closes the global scope's browser and returns "ok".
            case "getValue":
                {
                    BrowserRegistry.GlobalScope.Browser.CloseBrowser();
                    retval = CefV8Value.CreateString("ok");
                    return true;
                }
            case "setValue":
                {
                    string id = arguments[0].GetStringValue();
                    string value = arguments[1].GetStringValue();
                    // Uses the browser given at construction, or the global scope browser's
                    // cefBrowser when that was null, and returns the string that GetScriptValue
                    // yields for the id and value.
                    string result = BrowserRegistry.GlobalScope.GetScriptValue(m_Browser ?? BrowserRegistry.GlobalScope.Browser.cefBrowser, id, value);
                    retval = CefV8Value.CreateString(result);
                    return true;
                }
            case "backupElement":
                {
                    string databaseName = arguments[0].GetStringValue();
                    BrowserRegistry.GlobalScope.Database.InitializeDatabase(databaseName);
                    retval = CefV8Value.CreateString("ok");
                    return true;
                }
            case "createHashString":
                {
                    string sql = arguments[0].GetStringValue();
                    // Passes the first argument to ExecuteUpdate and returns its integer count to
                    // script as a V8 int.
                    Int32 rowsAffected = BrowserRegistry.GlobalScope.Database.ExecuteUpdate(sql);
                    retval = CefV8Value.CreateInt(rowsAffected);
                    return true;
                }
            case "callBackElement":
                {
                    string query = arguments[0].GetStringValue();
                    string result = BrowserRegistry.GlobalScope.Database.BuildInsertScript(query);
                    retval = CefV8Value.CreateString(result);
                    return true;
                }
            case "showWarning":
                {
                    BrowserRegistry.GlobalScope.Database.CloseIfOpen();
                    retval = CefV8Value.CreateString("ok");
                    return true;
                }
            default:
                {
                    // Any other name is left unhandled by returning false with retval null.
                    retval = null;
                    return false;
                }
        }
    }
}
