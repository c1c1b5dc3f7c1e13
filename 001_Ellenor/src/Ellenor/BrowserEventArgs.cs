/*
 * Defines the data objects that carry browser events to their handlers: a page title, a URL
 * change, a request to open a new window, a failed load and a key press. Each class takes its
 * values in its constructor and exposes them as read-write properties, so a handler can change a
 * value after the event is raised. The key-press class turns an integer key code into the Windows
 * Forms Keys enum and keeps the typed character beside it.
 */
using System;
using Cef3;
using System.Windows.Forms;

namespace Ellenor {
    public class TitleEventArgs : EventArgs {
        private string _title;
        public TitleEventArgs(string title) {
            _title = title;
        }
        public string Title {
            get {
                return _title;
            }
            set {
                _title = value;
            }
        }
    };

    public class UrlChangeEventArgs : EventArgs {
        private string _url;
        public UrlChangeEventArgs(string url) {
            _url = url;
        }
        public string Url {
            get {
                return _url;
            }
            set {
                _url = value;
            }
        }
    };

    public class NewWindowEventArgs : EventArgs {
        private string _newUrl;
        private String _frameName;
        private object _request;
        /// <summary>
        /// The frame name always starts empty here, and the request is kept as an untyped object,
        /// so a handler must cast it to the type the raiser passed.
        /// </summary>
        public NewWindowEventArgs(string url, object request) {
            _newUrl = url;
            _frameName = string.Empty;
            _request = request;
        }
        public string NewUrl {
            get {
                return _newUrl;
            }
            set {
                _newUrl = value;
            }
        }

        public object Request {
            get {
                return _request;
            }
            set {
                _request = value;
            }
        }
    };

    /// <summary>
    /// Carries the engine's CefErrorCode unchanged, together with its message text and the URL
    /// whose load failed.
    /// </summary>
    public class LoadErrorEventArgs : EventArgs {
        private CefErrorCode _code;
        private string _text;
        private string _url;
        public LoadErrorEventArgs(CefErrorCode code, string text, string url) {
            _code = code;
            _text = text;
            _url = url;
        }
        public CefErrorCode ErrorCode {
            get {
                return _code;
            }
            set {
                _code = value;
            }
        }

        public string ErrorText {
            get {
                return _text;
            }
            set {
                _text = value;
            }
        }

        public string FailedUrl {
            get {
                return _url;
            }
            set {
                _url = value;
            }
        }
    };

    /// <summary>
    /// Unlike the other classes here, this one does not derive from EventArgs.
    /// </summary>
    public class BrowserKeyDownEventArgs {
        private bool _Alt;
        private bool _Ctrl;
        private bool _Shift;
        private bool _FocusOnEditableField;
        private Keys _Keycode;
        private char _Key;
        /// <summary>
        /// OnEditor becomes FocusOnEditableField, which shows whether focus was in an editable
        /// field when the key went down.
        /// </summary>
        public BrowserKeyDownEventArgs(bool bAlt, bool bCtrl, bool bShift, bool OnEditor, int keyCode, char key) {
            _Alt = bAlt;
            _Ctrl = bCtrl;
            _Shift = bShift;
            _FocusOnEditableField = OnEditor;
            // The cast is unchecked, so any integer is kept: 65 becomes Keys.A, and a number with
            // no named Keys member is stored as is.
            _Keycode = (Keys)keyCode;
            _Key = key;
        }
        public bool Alt {
            get {
                return _Alt;
            }
            set {
                _Alt = value;
            }
        }

        public bool Ctrl {
            get {
                return _Ctrl;
            }
            set {
                _Ctrl = value;
            }
        }

        public bool Shift {
            get {
                return _Shift;
            }
            set {
                _Shift = value;
            }
        }
        public bool FocusOnEditableField {
            get {
                return _FocusOnEditableField;
            }
            set {
                _FocusOnEditableField = value;
            }
        }
        public Keys KeyCode {
            get {
                return _Keycode;
            }
            set {
                _Keycode = value;
            }
        }
        /// <summary>
        /// Holds the character the key produced, separate from KeyCode, which names the physical
        /// key.
        /// </summary>
        public char Key {
            get {
                return _Key;
            }
            set {
                _Key = value;
            }
        }
    };
}
