// Stand-in for the Cef3 engine API (CefGlue-shaped): script contexts and values. Script runs in
// Jint, one engine a context, with the frame's document. Functions set on the global object, and an extension's
// "native function NAME();" declarations, call their CefV8Handler with the function's name.
// A value wraps a plain .NET object (string, int, double, bool, DateTime) or a function.
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using Jint;
using Jint.Native;
using Jint.Runtime.Interop;

namespace Cef3
{
    public sealed class CefV8Exception
    {
        internal CefV8Exception(string message) { Message = message; }
        public string Message { get; private set; }
    }

    public sealed class CefV8Context
    {
        readonly CefV8Value global;
        Engine engine;
        internal CefV8Context(CefFrame frame) { Frame = frame; global = new CefV8Value(null) { Context = this }; }

        public CefFrame Frame { get; private set; }
        public CefV8Value GetGlobal() { return global; }

        public bool TryEval(string code, out CefV8Value returnValue, out CefV8Exception exception)
        {
            try
            {
                returnValue = CefV8Value.FromJs(Engine.Evaluate(code));
                exception = null;
                return true;
            }
            catch (Exception e)
            {
                returnValue = null;
                exception = new CefV8Exception(e.Message);
                return false;
            }
        }

        /// <summary>As in the engine, an error in script run this way reaches no caller.</summary>
        internal void Execute(string code)
        {
            try { Engine.Execute(code); } catch (Exception) { }
        }

        /// <summary>Made on first use, with the global object's values and the registered extensions.</summary>
        Engine Engine
        {
            get
            {
                if (engine != null) return engine;
                engine = new Engine();
                engine.SetValue("document", new ScriptDocument(Frame.Document));
                foreach (KeyValuePair<string, CefV8Value> p in global.Properties) SetGlobal(p.Key, p.Value);
                foreach (KeyValuePair<string, CefV8Handler> extension in CefRuntime.Extensions.Values)
                {
                    CefV8Handler handler = extension.Value;
                    engine.Execute(Regex.Replace(extension.Key, @"native\s+function\s+(\w+)\s*\(\s*\)\s*;?", m =>
                    {
                        string name = m.Groups[1].Value, native = "__native_" + name;
                        engine.SetValue(native, Function(name, handler));
                        return "function " + name + "() { return " + native + ".apply(this, arguments); }";
                    }));
                }
                return engine;
            }
        }

        internal void SetGlobal(string key, CefV8Value value)
        {
            if (engine != null) engine.SetValue(key, value.Handler != null ? Function(value.FunctionName, value.Handler) : JsValue.FromObject(engine, value.Value));
        }

        /// <summary>Calls the handler with the function's name; an exception it reports is thrown in script.</summary>
        ClrFunction Function(string name, CefV8Handler handler)
        {
            return new ClrFunction(engine, name, (self, args) =>
            {
                CefV8Value[] arguments = Array.ConvertAll(args, CefV8Value.FromJs);
                CefV8Value result;
                string exception;
                bool handled = handler.InvokeExecute(name, CefV8Value.FromJs(self), arguments, out result, out exception);
                if (exception != null) throw new Jint.Runtime.JavaScriptException(exception);
                return handled && result != null ? JsValue.FromObject(engine, result.Value) : JsValue.Undefined;
            });
        }
    }

    public sealed class CefV8Value
    {
        internal readonly object Value;
        internal readonly Dictionary<string, CefV8Value> Properties = new Dictionary<string, CefV8Value>();
        internal string FunctionName;
        internal CefV8Handler Handler;
        internal CefV8Context Context;

        internal CefV8Value(object value) { Value = value; }

        /// <summary>A whole number in int range is an int, as V8 keeps it.</summary>
        internal static CefV8Value FromJs(JsValue js)
        {
            if (js.IsString()) return new CefV8Value(js.AsString());
            if (js.IsBoolean()) return new CefV8Value(js.AsBoolean());
            if (js.IsDate()) return new CefV8Value(js.AsDate().ToDateTime());
            if (!js.IsNumber()) return new CefV8Value(null);
            double d = js.AsNumber();
            return d == Math.Floor(d) && d >= int.MinValue && d <= int.MaxValue ? new CefV8Value((int)d) : new CefV8Value(d);
        }

        public static CefV8Value CreateString(string value) { return new CefV8Value(value); }
        public static CefV8Value CreateInt(int value) { return new CefV8Value(value); }
        public static CefV8Value CreateFunction(string name, CefV8Handler handler) { return new CefV8Value(null) { FunctionName = name, Handler = handler }; }

        public bool IsString { get { return Value is string; } }
        public bool IsInt { get { return Value is int; } }
        /// <summary>As in V8, every number is a double, an int as well.</summary>
        public bool IsDouble { get { return Value is int || Value is double; } }
        public bool IsBool { get { return Value is bool; } }
        public bool IsDate { get { return Value is DateTime; } }

        public string GetStringValue() { return Value as string ?? string.Empty; }
        public int GetIntValue() { return Value is int ? (int)Value : 0; }
        public double GetDoubleValue() { return IsDouble ? Convert.ToDouble(Value) : 0; }
        public bool GetBoolValue() { return Value is bool && (bool)Value; }
        public DateTime GetDateValue() { return Value is DateTime ? (DateTime)Value : default(DateTime); }

        /// <summary>On a context's global object the value is visible to that context's script.</summary>
        public bool SetValue(string key, CefV8Value value, CefV8PropertyAttribute attribute)
        {
            Properties[key] = value;
            if (Context != null) Context.SetGlobal(key, value);
            return true;
        }
    }
}
