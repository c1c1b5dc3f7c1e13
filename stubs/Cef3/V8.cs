// Stand-in for the Cef3 engine API (CefGlue-shaped): script contexts and values. No script engine
// runs yet: TryEval fails and ExecuteJavaScript does nothing. A value wraps a plain .NET object
// (string, int, double, bool, DateTime), a function (name and handler) or an object's properties.
using System;
using System.Collections.Generic;

namespace Cef3
{
    public sealed class CefV8Exception
    {
        internal CefV8Exception(string message) { Message = message; }
        public string Message { get; private set; }
    }

    public sealed class CefV8Context
    {
        readonly CefV8Value global = new CefV8Value(null);
        internal CefV8Context(CefFrame frame) { Frame = frame; }

        public CefFrame Frame { get; private set; }
        public CefV8Value GetGlobal() { return global; }

        public bool TryEval(string code, out CefV8Value returnValue, out CefV8Exception exception)
        {
            returnValue = null;
            exception = new CefV8Exception("no script engine");
            return false;
        }

        internal void Execute(string code) { }
    }

    public sealed class CefV8Value
    {
        readonly object value;
        internal readonly Dictionary<string, CefV8Value> Properties = new Dictionary<string, CefV8Value>();
        internal string FunctionName;
        internal CefV8Handler Handler;

        internal CefV8Value(object value) { this.value = value; }

        public static CefV8Value CreateString(string value) { return new CefV8Value(value); }
        public static CefV8Value CreateInt(int value) { return new CefV8Value(value); }
        public static CefV8Value CreateFunction(string name, CefV8Handler handler) { return new CefV8Value(null) { FunctionName = name, Handler = handler }; }

        public bool IsString { get { return value is string; } }
        public bool IsInt { get { return value is int; } }
        /// <summary>As in V8, every number is a double, an int as well.</summary>
        public bool IsDouble { get { return value is int || value is double; } }
        public bool IsBool { get { return value is bool; } }
        public bool IsDate { get { return value is DateTime; } }

        public string GetStringValue() { return value as string ?? string.Empty; }
        public int GetIntValue() { return value is int ? (int)value : 0; }
        public double GetDoubleValue() { return IsDouble ? Convert.ToDouble(value) : 0; }
        public bool GetBoolValue() { return value is bool && (bool)value; }
        public DateTime GetDateValue() { return value is DateTime ? (DateTime)value : default(DateTime); }

        public bool SetValue(string key, CefV8Value value, CefV8PropertyAttribute attribute)
        {
            Properties[key] = value;
            return true;
        }
    }
}
