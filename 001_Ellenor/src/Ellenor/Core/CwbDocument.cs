/*
 * Holds a browser's DOM snapshot as a tree of CwbElement plus its cookies, and searches that tree.
 * Load sends a message to the renderer process, busy-waits on a shared global flag, then takes the
 * root stored under this browser's identifier and starts a cookie visit for the main frame URL.
 * The tag and id searches walk Root's children recursively, so Root must be set first.
 */
using System;
using System.Collections.Generic;
using System.Security.Authentication;
using System.Net;
using System.Net.Security;
using System.IO;
using Cef3;
namespace Ellenor.Core
{
    public class CwbDocument
    {
        internal List<CwbCookie> CookieList;
        public List<CwbCookie> Cookies { get { return CookieList; } set { CookieList = value; } }
		internal string CookieHeader;
        public string Cookie { get { return CookieHeader; } set { CookieHeader = value; } }
        CwbElement root;
        public CwbElement Root { get { return root; } set { root = value; } }
        CefBrowser webView;
        public CwbDocument(CefBrowser browser)
        {
            CookieList = new List<CwbCookie>();
            this.webView = browser;
        }
        public void Load()
        {
            // Clearing the flag before sending keeps the wait loop from passing on a true left by
            // an earlier load.
            BrowserRegistry.GlobalScope.IsLoaded = false;
            if (Root != null)
            {
                Root.ChildElements.Clear();
            }
            this.webView.SendProcessMessage(CefProcessId.Renderer, CefProcessMessage.Create(ProcessMessages.StringTable.GetString(2424)));
            // The loop has no timeout or sleep, so the calling thread spins until other code sets
            // IsLoaded.
            do { } while (!BrowserRegistry.GlobalScope.IsLoaded);
            root = BrowserRegistry.GlobalScope.ElementsByBrowser[this.webView.Identifier];
            // Passing true includes HttpOnly cookies, and the collector receives this document.
            CefCookieManager.GetGlobal(null).VisitUrlCookies(this.webView.GetMainFrame().Url,true,new CookieExport.CookieCollector(CookieScope.CookieFilter.Document,this));
        }
        public List<CwbElement> GetElementsByTagName(string tagName)
        {
            return GetElementsByTagNameProvider(tagName, Root);
        }
        /// <summary>
        /// Children with a null or empty tag name are skipped along with their whole subtree.
        /// </summary>
        private List<CwbElement> GetElementsByTagNameProvider(string tagName, CwbElement element)
        {
            List<CwbElement> elements = new List<CwbElement>();
            foreach (CwbElement el in element.ChildElements)
            {
                if (!string.IsNullOrEmpty(el.TagName))
                {
                    var tag = GetElementsByTagNameProvider(tagName, el);
                    // A match is added before its descendants, so for root > div > div a search
                    // for "DIV" returns the outer div first.
                    if (el.TagName.ToUpper() == tagName.ToUpper()) elements.Add(el);
                    elements.AddRange(tag);
                }
            }
            return elements;
        }
        public CwbElement GetElementById(string id)
        {
            return GetElementById(id, Root);
        }
        /// <summary>
        /// Returns the first case-insensitive id match in depth-first order, or null when none is
        /// found.
        /// </summary>
        private CwbElement GetElementById(string id, CwbElement element)
        {
            CwbElement tmpElement = null;
            foreach (CwbElement el in element.ChildElements)
            {
                if (el.Id.ToUpper() == id.ToUpper())	return el;
                tmpElement = GetElementById(id, el);
                if (tmpElement == null) continue;
                if (tmpElement.Id.ToUpper() == id.ToUpper())	return tmpElement;
            }
            return null;
        }
    }
}
