// Stand-in for the Cef3 engine API (CefGlue-shaped): the DOM a CefDomVisitor walks, kept by
// HtmlAgilityPack. Names and values follow CEF: tag names upper case, "" where CEF gives an
// empty string for a node that is not an element. A node's event listeners are called when page
// script clicks it or dispatches an event to it.
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using HtmlAgilityPack;
using Jint;
using Jint.Native;

namespace Cef3
{
    public sealed class CefDomDocument
    {
        readonly HtmlDocument document = new HtmlDocument();
        internal CefDomDocument(string html) { document.LoadHtml(html); }

        public CefDomNode Root { get { return new CefDomNode(document.DocumentNode); } }

        /// <summary>Ids are matched case-sensitively, as in a browser; null when none matches.</summary>
        public CefDomNode GetElementById(string id)
        {
            HtmlNode node = document.DocumentNode.Descendants().FirstOrDefault(n => n.NodeType == HtmlNodeType.Element && n.GetAttributeValue("id", null) == id);
            return node == null ? null : new CefDomNode(node);
        }
    }

    /// <summary>The engine calls HandleEvent when the node it was added to gets an event of its type.</summary>
    public abstract class CefDomEventListener
    {
        protected abstract void HandleEvent(CefDomEvent e);
        internal void InvokeHandleEvent(CefDomEvent e) { HandleEvent(e); }
    }

    public sealed class CefDomEvent
    {
        internal CefDomEvent(CefDomNode target) { Target = target; }
        public CefDomNode Target { get; private set; }
    }

    public sealed class CefDomNode
    {
        static readonly string[] nonTextInputs = { "checkbox", "radio", "submit", "button", "hidden", "image", "reset", "file" };
        static readonly ConditionalWeakTable<HtmlNode, List<KeyValuePair<string, CefDomEventListener>>> listeners = new ConditionalWeakTable<HtmlNode, List<KeyValuePair<string, CefDomEventListener>>>();
        readonly HtmlNode node;
        internal CefDomNode(HtmlNode node) { this.node = node; }

        public bool IsElement { get { return node.NodeType == HtmlNodeType.Element; } }
        public bool HasChildren { get { return node.HasChildNodes; } }
        public bool HasAttributes { get { return IsElement && node.HasAttributes; } }
        public CefDomNode FirstChild { get { return Wrap(node.FirstChild); } }
        public CefDomNode NextSibling { get { return Wrap(node.NextSibling); } }
        public string ElementTagName { get { return IsElement ? node.Name.ToUpperInvariant() : string.Empty; } }
        public string InnerText { get { return IsElement ? HtmlEntity.DeEntitize(node.InnerText) : string.Empty; } }

        /// <summary>A form control's value, a text node's text, else "".</summary>
        public string Value
        {
            get
            {
                if (!IsElement) return node.NodeType == HtmlNodeType.Text ? HtmlEntity.DeEntitize(node.InnerText) : string.Empty;
                switch (node.Name)
                {
                    case "input": return node.GetAttributeValue("value", string.Empty);
                    case "textarea": return HtmlEntity.DeEntitize(node.InnerText);
                    case "select":
                        HtmlNode option = node.Descendants("option").FirstOrDefault(o => o.Attributes["selected"] != null) ?? node.Descendants("option").FirstOrDefault();
                        return option == null ? string.Empty : option.GetAttributeValue("value", HtmlEntity.DeEntitize(option.InnerText));
                    default: return string.Empty;
                }
            }
        }

        /// <summary>A text field, a textarea, or an element with role="textbox".</summary>
        public bool IsEditable
        {
            get
            {
                if (!IsElement) return false;
                if (node.Name == "textarea") return true;
                if (node.Name == "input") return !nonTextInputs.Contains(node.GetAttributeValue("type", "text").ToLowerInvariant());
                return node.GetAttributeValue("role", string.Empty).ToLowerInvariant() == "textbox";
            }
        }

        public bool HasAttribute(string attrName) { return IsElement && node.Attributes[attrName] != null; }
        public string GetAttribute(string attrName) { return IsElement ? node.GetAttributeValue(attrName, string.Empty) : string.Empty; }

        public bool SetAttribute(string attrName, string value)
        {
            if (!IsElement) return false;
            node.SetAttributeValue(attrName, value);
            return true;
        }

        public IDictionary<string, string> GetAttributes()
        {
            Dictionary<string, string> attributes = new Dictionary<string, string>();
            if (IsElement) foreach (HtmlAttribute a in node.Attributes) attributes[a.Name] = a.Value;
            return attributes;
        }

        /// <summary>As in the DOM, a listener that equals one already added for the type is not added again.</summary>
        public void AddEventListener(string eventType, CefDomEventListener listener, bool useCapture)
        {
            List<KeyValuePair<string, CefDomEventListener>> list = listeners.GetOrCreateValue(node);
            KeyValuePair<string, CefDomEventListener> entry = new KeyValuePair<string, CefDomEventListener>(eventType, listener);
            if (!list.Contains(entry)) list.Add(entry);
        }

        /// <summary>Calls the listeners added for the type, in the order they were added.</summary>
        internal void DispatchEvent(string eventType)
        {
            List<KeyValuePair<string, CefDomEventListener>> list;
            if (!listeners.TryGetValue(node, out list)) return;
            foreach (KeyValuePair<string, CefDomEventListener> entry in list.ToArray())
                if (entry.Key == eventType) entry.Value.InvokeHandleEvent(new CefDomEvent(this));
        }

        static CefDomNode Wrap(HtmlNode node) { return node == null ? null : new CefDomNode(node); }
    }

    /// <summary>What page script reaches of the DOM: document.getElementById, and an element's click() and dispatchEvent({ type }).</summary>
    internal sealed class ScriptDocument
    {
        readonly CefDomDocument document;
        internal ScriptDocument(CefDomDocument document) { this.document = document; }

        public ScriptElement getElementById(string id)
        {
            CefDomNode node = document.GetElementById(id);
            return node == null ? null : new ScriptElement(node);
        }
    }

    internal sealed class ScriptElement
    {
        readonly CefDomNode node;
        internal ScriptElement(CefDomNode node) { this.node = node; }

        public void click() { node.DispatchEvent("click"); }

        public bool dispatchEvent(JsValue e)
        {
            node.DispatchEvent(e.AsObject().Get("type").AsString());
            return true;
        }
    }
}
