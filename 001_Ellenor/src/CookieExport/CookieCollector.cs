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
        /// The document whose cookie list and header the visited cookies are added to.
        /// </summary>
        private CwbDocument document;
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
            if (this.filter == CookieScope.CookieFilter.Delete)
            {
                deleteCookie = true;
            }
            else if (this.filter == CookieScope.CookieFilter.Collect)
            {
                // Each cookie becomes name + separator + value + terminator, using two looked-up
                // table strings, and is appended to CookieHeader in visit order, so the header
                // grows by one pair per visited cookie.
                this.document.CookieHeader += String.Concat(cookie.Name, LookupString(2002), cookie.Value, LookupString(2008));
                // The copy is taken field by field into a new CwbCookie, so the list holds managed
                // values rather than the CefCookie passed to this call.
                CwbCookie copy = new CwbCookie();
                copy.Creation = cookie.Creation;
                copy.Domain = cookie.Domain;
                copy.Expires = cookie.Expires;
                copy.HttpOnly = cookie.HttpOnly;
                copy.LastAccess = cookie.LastAccess;
                copy.Name = cookie.Name;
                copy.Path = cookie.Path;
                copy.Secure = cookie.Secure;
                copy.Value = cookie.Value;
                this.document.CookieList.Add(copy);
            }
            // Returning true keeps the walk going, so every stored cookie is visited whatever the
            // mode; returning false would end the walk after this cookie.
            return true;
        }
        #endregion

        #region Constructor
        public CookieCollector(CookieScope.CookieFilter filter, CwbDocument document)
        {
            this.filter = filter;
            this.document = document;
        }
        #endregion

        #region Internal Methods
        internal static string LookupString(int id)
        {
            return ProcessMessages.StringTable.GetString(id);
        }
        #endregion

    }

}
