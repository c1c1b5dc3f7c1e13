namespace CookieExport
{
    #region Using
    using System;
    using System.IO;
    using Cef3;
    using Ellenor.Core;
    #endregion

    /// <summary>
    /// Класс обработки Cookie
    /// </summary>
    internal class CookieCollector : CefCookieVisitor
    {
        #region Members
        /// <summary>
        /// Chosen once at construction and not changed afterwards, so one visitor applies a single
        /// mode to all cookies.
        /// </summary>
        private CookieScope.CookieFilter filter;

        /// <summary>
        /// Held as object but always read as CwbDocument; the constructor only accepts a
        /// CwbDocument.
        /// </summary>
        private object document;
        #endregion

        #region CefCookieVisitor Members
        /// <summary>
        /// Called once per stored cookie; count and total are not used.
        /// </summary>
        protected override bool Visit(CefCookie cookie, int count, int total, out bool deleteCookie)
        {
            // The out parameter must be set on every path; any filter other than Delete or Collect
            // leaves the cookie untouched and records nothing.
            deleteCookie = false;
            CookieScope.CookieFilter x = this.filter;
            if (x == CookieScope.CookieFilter.Delete)
            {
                deleteCookie = true;
            }
            else if (x == CookieScope.CookieFilter.Collect)
            {
                // Each cookie becomes name + separator + value + terminator, using two looked-up
                // table strings, and is appended to CookieHeader in visit order, so the header
                // grows by one pair per visited cookie.
                string v = (string)CookieCollector.JoinFields(CookieCollector.GetName(cookie), CookieCollector.LookupString(2002), CookieCollector.GetValue(cookie), CookieCollector.LookupString(2008));
                object z = this.document;
                ((CwbDocument)z).CookieHeader = (string)CookieCollector.AppendString(((CwbDocument)z).CookieHeader, v);
                // The copy is taken field by field into a new CwbCookie, so the list holds managed
                // values rather than the CefCookie passed to this call.
                CwbCookie w = new CwbCookie();
                CookieCollector.SetCreation(w, CookieCollector.GetCreation(cookie));
                CookieCollector.SetDomain(w, CookieCollector.GetDomain(cookie));
                w.Expires = cookie.Expires;
                CookieCollector.SetHttpOnly(w, CookieCollector.GetHttpOnly(cookie));
                CookieCollector.SetLastAccess(w, CookieCollector.GetLastAccess(cookie));
                CookieCollector.SetName(w, CookieCollector.GetName(cookie));
                CookieCollector.SetPath(w, CookieCollector.GetPath(cookie));
                CookieCollector.SetSecure(w, CookieCollector.GetSecure(cookie));
                CookieCollector.SetValue(w, CookieCollector.GetValue(cookie));
                ((CwbDocument)this.document).CookieList.Add(w);
            }
            // Returning true keeps the walk going, so every stored cookie is visited whatever the
            // mode; returning false would end the walk after this cookie.
            return true;
        }
        #endregion

        #region Constructor
        public CookieCollector(CookieScope.CookieFilter e, CwbDocument h)
        {
            this.filter = e;
            this.document = h;
        }
        #endregion

        #region Intrenal Methods
        /// <summary>
        /// The accessors below take object and cast, so passing any other type throws
        /// InvalidCastException.
        /// </summary>
        internal static object GetName(object e)
        {
            return ((CefCookie)e).Name;
        }

        internal static object LookupString(int e)
        {
            return ProcessMessages.StringTable.CXBQFN4CDs(e);
        }

        internal static object GetValue(object e)
        {
            return ((CefCookie)e).Value;
        }

        internal static object JoinFields(object e, object h, object o, object u)
        {
            return String.Concat((string)e, (string)h, (string)o, (string)u);
        }

        internal static object AppendString(object e, object h)
        {
            return String.Concat((string)e, (string)h);
        }

        internal static DateTime GetCreation(object e)
        {
            return ((CefCookie)e).Creation;
        }

        internal static void SetCreation(object e, DateTime value)
        {
            ((CwbCookie)e).Creation = value;
        }

        internal static object GetDomain(object e)
        {
            return ((CefCookie)e).Domain;
        }

        internal static void SetDomain(object e, object h)
        {
            ((CwbCookie)e).Domain = (string)h;
        }

        internal static bool GetHttpOnly(object e)
        {
            return ((CefCookie)e).HttpOnly;
        }

        internal static void SetHttpOnly(object e, bool value)
        {
            ((CwbCookie)e).HttpOnly = value;
        }

        internal static DateTime GetLastAccess(object e)
        {
            return ((CefCookie)e).LastAccess;
        }

        internal static void SetLastAccess(object e, DateTime value)
        {
            ((CwbCookie)e).LastAccess = value;
        }

        internal static void SetName(object e, object h)
        {
            ((CwbCookie)e).Name = (string)h;
        }

        internal static object GetPath(object e)
        {
            return ((CefCookie)e).Path;
        }

        internal static void SetPath(object e, object h)
        {
            ((CwbCookie)e).Path = (string)h;
        }

        internal static bool GetSecure(object e)
        {
            return ((CefCookie)e).Secure;
        }

        internal static void SetSecure(object e, bool value)
        {
            ((CwbCookie)e).Secure = value;
        }

        internal static void SetValue(object e, object h)
        {
            ((CwbCookie)e).Value = (string)h;
        }
        #endregion

    }

}
