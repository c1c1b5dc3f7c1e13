using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Cef3;
namespace DomScraper
{
	internal partial class PageVisitor : Cef3.CefDomVisitor
	{
		private MessageKind messageKind;
		private object elementId;
		private object elementValue;
		private object binding;
		private object browser;
		/// <summary>
		/// Used for GetValue, SetValue and FindElement. elementValue stays null, and binding stays
		/// null, so FindElement would fail when it reads the binding.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public PageVisitor(Cef3.CefBrowser browser, MessageKind kind, string id)
		{
			FlushLog();
			InitializeVisitor(this);
			messageKind = kind;
			elementId = id;
			this.browser = browser;
		}
		/// <summary>
		/// Used for SetValue, where value is written to the element with the given id.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public PageVisitor(Cef3.CefBrowser browser, MessageKind kind, string id, string value)
		{
			FlushLog();
			InitializeVisitor(this);
			messageKind = kind;
			elementId = id;
			elementValue = value;
			this.browser = browser;
		}
		/// <summary>
		/// Used for BindEvents and FindElement. elementId stays null, and the binding supplies both
		/// the id and the listener.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public PageVisitor(Cef3.CefBrowser browser, MessageKind kind, ListenerBinding listenerBinding)
		{
			FlushLog();
			InitializeVisitor(this);
			this.browser = browser;
			messageKind = kind;
			binding = listenerBinding;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		protected override void Visit(Cef3.CefDomDocument document)
		{
			CefDomNode node;
			CefDomNode root;
			string path;
			switch (messageKind)
			{
			case MessageKind.GetValue:
				// Cleared first so that a missing element leaves an empty value rather than the
				// previous result.
				BrowserRegistry.GlobalScope.ElementValue = "";
				node = (CefDomNode)GetElementById2(document, elementId);
				if (node == null)
				{
					// IsLoaded is set on the missing-element path as well as the found path, so a
					// caller waiting on it is released either way.
					BrowserRegistry.GlobalScope.IsLoaded = true;
					return;
				}
				BrowserRegistry.GlobalScope.ElementValue = GetNodeValue(node);
				// For any tag other than the one named by this resource string, the inner text
				// replaces the node value read above.
				if (IsNotEqual(ToLowerName(GetTagName(node)), GetResourceString(2014)))
				{
					BrowserRegistry.GlobalScope.ElementValue = GetInnerText(node);
				}
				BrowserRegistry.GlobalScope.IsLoaded = true;
				break;
			case MessageKind.SetValue:
				node = (CefDomNode)GetElementById2(document, elementId);
				if (node == null)
				{
					return;
				}
				// Editable nodes get the attribute set directly. Other nodes are changed by a
				// script built from a format string, with the id as {0} and the value as {1}.
				if (IsNodeEditable(node))
				{
					SetNodeAttribute(node, GetResourceString(2028), elementValue);
				}
				else
				{
					string script = (string)GetResourceString(2042);
					script = (string)FormatString(script, elementId, elementValue);
					RunScript(BrowserRegistry.GlobalScope.WebBrowser, script);
				}
				break;
			case MessageKind.FindElement:
				// The outcome is only whether the lookup returned null. Nothing is stored, and
				// IsLoaded is not set.
				node = (CefDomNode)GetElementById2(document, GetBindingId(binding));
				if (node == null)
				{
					return;
				}
				break;
			case MessageKind.LoadTree:
			{
				// IsLoaded stays false while the tree is built and becomes true only after the
				// whole recursion finishes.
				BrowserRegistry.GlobalScope.IsLoaded = false;
				root = (CefDomNode)GetDocumentRoot(document);
				Ellenor.Core.CwbElement rootElement = CreateElement(root);
				// The tree for each browser identifier is replaced on every LoadTree, so only the
				// latest scan is kept per browser.
				if (!BrowserRegistry.GlobalScope.ElementsByBrowser.ContainsKey(GetBrowserId(browser)))
				{
					BrowserRegistry.GlobalScope.ElementsByBrowser.Add(GetBrowserId(browser), rootElement);
				}
				else
				{
					BrowserRegistry.GlobalScope.ElementsByBrowser[GetBrowserId(browser)] = rootElement;
				}
				path = (string)GetResourceString(2144);
				SetIndexPath(rootElement, path);
				BuildElementTree(root, rootElement, path);
				BrowserRegistry.GlobalScope.IsLoaded = true;
				break;
			}
			case MessageKind.BindEvents:
				root = (CefDomNode)GetDocumentRoot(document);
				path = (string)GetResourceString(2144);
				// The walk starts at the document root with the same root path as LoadTree, so the
				// binding id is compared against the same index paths the tree holds.
				BindListeners(root, path, new ElementListenerHost((Ellenor.ChromeWebBrowser.TCallBackElementEventListener)GetListener(binding)));
				BrowserRegistry.GlobalScope.IsLoaded = true;
				break;
			}
			// The early returns above skip this reset, so a GetValue, SetValue or FindElement
			// whose element is missing leaves messageKind unchanged.
			messageKind = MessageKind.None;
		}
		/// <summary>
		/// Depth-first walk that builds each child's index path the same way BuildElementTree does.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public void BindListeners(CefDomNode node, string path, ElementListenerHost listenerHost)
		{
			if (!HasChildNodes(node))
			{
				return;
			}
			CefDomNode child = (CefDomNode)GetFirstChild(node);
			for (int index = 0; child != null; index++)
			{
				string childPath = (string)ConcatPath(path, GetResourceString(2150), index.ToString());
				// When a child's path equals the binding id, the listener is attached to that child
				// for the binding's event, and the remaining siblings at this level are skipped. The
				// caller's level continues with its own next sibling.
				if (IsEqual(childPath, GetBindingId(binding)))
				{
					AddEventListener(child, GetLabel(binding), listenerHost);
					return;
				}
				BindListeners(child, childPath, listenerHost);
				child = (CefDomNode)GetNextSibling(child);
				// Application.DoEvents runs after each sibling except the first, which keeps the
				// UI pumping during long walks. Other message handlers, including ones that start
				// another Visit, can run in the middle of the traversal.
				if (index > 0)
				{
					ProcessMessages();
				}
			}
		}
		/// <summary>
		/// Mirrors the DOM under node into parent.ChildElements, keeping document order.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public void BuildElementTree(CefDomNode node, Ellenor.Core.CwbElement parent, string path)
		{
			if (!HasChildNodes(node))
			{
				return;
			}
			CefDomNode child = (CefDomNode)GetFirstChild(node);
			for (int index = 0; child != null; index++)
			{
				Ellenor.Core.CwbElement element = CreateElement(child);
				// The child path is the parent path, then the separator string, then the
				// zero-based sibling index. With root path R and separator s, the second child of
				// the root's first child gets R + s + "0" + s + "1".
				SetIndexPath(element, ConcatPath(path, GetResourceString(2150), index.ToString()));
				parent.ChildElements.Add(element);
				// The recursion reads the path back from the element, so the children build on
				// exactly what was stored.
				BuildElementTree(child, element, (string)GetIndexPath(element));
				child = (CefDomNode)GetNextSibling(child);
				if (index > 0)
				{
					ProcessMessages();
				}
			}
		}
		/// <summary>
		/// Builds one CwbElement from a node, including a copy of every attribute pair.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private Ellenor.Core.CwbElement CreateElement(CefDomNode node)
		{
			// Stays empty when the node lacks the attribute, so elements without an id get an
			// empty string, never null.
			string id = string.Empty;
			if (NodeHasAttribute(node, GetResourceString(2156)))
			{
				id = (string)GetNodeAttribute(node, GetResourceString(2156));
			}
			Ellenor.Core.CwbElement element = new Ellenor.Core.CwbElement((CefBrowser)browser, id, (string)GetTagName(node), (string)GetNodeAttribute(node, GetResourceString(2028)), IsElementNode(node), IsNodeEditable(node), HasChildNodes(node), (string)GetInnerText(node), NodeHasAttributes(node));
			IEnumerator<KeyValuePair<string, string>> enumerator = node.GetAttributes().GetEnumerator();
			try
			{
				while (MoveToNext(enumerator))
				{
					KeyValuePair<string, string> attribute = enumerator.Current;
					((ICollection<KeyValuePair<string, string>>)element.Attributes).Add(attribute);
				}
			}
			finally
			{
				if (enumerator != null)
				{
					DisposeEnumerator(enumerator);
				}
			}
			return element;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		static PageVisitor()
		{
			InitializeStatics();
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static void FlushLog()
		{
			Diagnostics.BootstrapHolder.Initialize();
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object GetElementById2(object document, object id)
		{
			return ((CefDomDocument)document).GetElementById((string)id);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object GetNodeValue(object node)
		{
			return ((CefDomNode)node).Value;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object GetTagName(object node)
		{
			return ((CefDomNode)node).ElementTagName;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object ToLowerName(object name)
		{
			return ((string)name).ToLower();
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object GetResourceString(int id)
		{
			return global::ProcessMessages.StringTable.GetString(id);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static bool IsNotEqual(object left, object right)
		{
			return (string)left != (string)right;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object GetInnerText(object node)
		{
			return ((CefDomNode)node).InnerText;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static bool IsNodeEditable(object node)
		{
			return ((CefDomNode)node).IsEditable;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static bool SetNodeAttribute(object node, object name, object value)
		{
			return ((CefDomNode)node).SetAttribute((string)name, (string)value);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object FormatString(object format, object first, object second)
		{
			return string.Format((string)format, first, second);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static void RunScript(object webBrowser, object script)
		{
			((Ellenor.ChromeWebBrowser)webBrowser).ExecuteScript((string)script);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object GetBindingId(object listenerBinding)
		{
			return ((ListenerBinding)listenerBinding).id;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object GetDocumentRoot(object document)
		{
			return ((CefDomDocument)document).Root;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static int GetBrowserId(object cefBrowser)
		{
			return ((CefBrowser)cefBrowser).Identifier;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static void SetIndexPath(object element, object path)
		{
			((Ellenor.Core.CwbElement)element).IndexPath = (string)path;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object GetLabel(object listenerBinding)
		{
			return ((ListenerBinding)listenerBinding).GetLabel();
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static void AddEventListener(object node, object eventType, object listener)
		{
			((CefDomNode)node).AddEventListener((string)eventType, (CefDomEventListener)listener, false);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object GetListener(object listenerBinding)
		{
			return ((ListenerBinding)listenerBinding).GetListener();
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static bool HasChildNodes(object node)
		{
			return ((CefDomNode)node).HasChildren;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object GetFirstChild(object node)
		{
			return ((CefDomNode)node).FirstChild;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object ConcatPath(object first, object second, object third)
		{
			return string.Concat((string)first, (string)second, (string)third);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static bool IsEqual(object left, object right)
		{
			return (string)left == (string)right;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object GetNextSibling(object node)
		{
			return ((CefDomNode)node).NextSibling;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static void ProcessMessages()
		{
			Application.DoEvents();
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object GetIndexPath(object element)
		{
			return ((Ellenor.Core.CwbElement)element).IndexPath;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static bool NodeHasAttribute(object node, object name)
		{
			return ((CefDomNode)node).HasAttribute((string)name);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static object GetNodeAttribute(object node, object name)
		{
			return ((CefDomNode)node).GetAttribute((string)name);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static bool IsElementNode(object node)
		{
			return ((CefDomNode)node).IsElement;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static bool NodeHasAttributes(object node)
		{
			return ((CefDomNode)node).HasAttributes;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static bool MoveToNext(object enumerator)
		{
			return ((IEnumerator)enumerator).MoveNext();
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static void DisposeEnumerator(object enumerator)
		{
			((IDisposable)enumerator).Dispose();
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static void InitializeStatics()
		{
			Bootstrap.Bootstrap.Initialize();
		}
	}
}
