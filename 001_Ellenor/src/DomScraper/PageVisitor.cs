/*
 * Runs one queued operation against a loaded CEF page, chosen by the message kind given at
 * construction: reading or writing an element's value by id, looking an element up, copying the
 * whole DOM into a tree of CwbElement objects, or attaching an event listener. Results and the
 * IsLoaded completion flag go into the shared BrowserRegistry.GlobalScope, which callers read
 * after a read, a tree load or a binding. Nodes are also addressed by index paths built from child
 * positions, the same way in BuildElementTree and BindListeners. A visit that reaches the end
 * resets the kind to None, so a later Visit on the same instance does nothing.
 */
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
		private string elementId;
		private string elementValue;
		/// <summary>
		/// Set only by the ListenerBinding constructor, yet FindElement, BindEvents and
		/// BindListeners all dereference it.
		/// </summary>
		private ListenerBinding binding;
		private Cef3.CefBrowser browser;
		[MethodImpl(MethodImplOptions.NoInlining)]
		public PageVisitor(Cef3.CefBrowser browser, MessageKind kind, string id)
		{
			InitializeRuntime();
			InitializeVisitor(this);
			messageKind = kind;
			elementId = id;
			this.browser = browser;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public PageVisitor(Cef3.CefBrowser browser, MessageKind kind, string id, string value)
		{
			InitializeRuntime();
			InitializeVisitor(this);
			messageKind = kind;
			elementId = id;
			elementValue = value;
			this.browser = browser;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public PageVisitor(Cef3.CefBrowser browser, MessageKind kind, ListenerBinding listenerBinding)
		{
			InitializeRuntime();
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
				// Cleared first so that a missing element leaves an empty value while IsLoaded is
				// still set to true.
				BrowserRegistry.GlobalScope.ElementValue = "";
				node = document.GetElementById(elementId);
				if (node == null)
				{
					BrowserRegistry.GlobalScope.IsLoaded = true;
					return;
				}
				BrowserRegistry.GlobalScope.ElementValue = node.Value;
				// The node's Value is kept only when its lower-cased tag name equals the fixed
				// resource string; for any other tag, InnerText replaces it.
				if (node.ElementTagName.ToLower() != GetResourceString(2014))
				{
					BrowserRegistry.GlobalScope.ElementValue = node.InnerText;
				}
				BrowserRegistry.GlobalScope.IsLoaded = true;
				break;
			case MessageKind.SetValue:
				node = document.GetElementById(elementId);
				if (node == null)
				{
					return;
				}
				// Editable nodes get the attribute set directly; other nodes fall back to a
				// script, formatted with the id as argument 0 and the value as argument 1, run
				// through the global web browser.
				if (node.IsEditable)
				{
					node.SetAttribute(GetResourceString(2028), elementValue);
				}
				else
				{
					BrowserRegistry.GlobalScope.WebBrowser.ExecuteScript(string.Format(GetResourceString(2042), elementId, elementValue));
				}
				break;
			case MessageKind.FindElement:
				node = document.GetElementById(binding.id);
				if (node == null)
				{
					return;
				}
				break;
			case MessageKind.LoadTree:
			{
				// Held false until the whole tree is built, so anyone polling the flag sees only a
				// finished tree.
				BrowserRegistry.GlobalScope.IsLoaded = false;
				root = document.Root;
				Ellenor.Core.CwbElement rootElement = CreateElement(root);
				// One root is kept per browser identifier, and a later load replaces the earlier
				// tree.
				if (!BrowserRegistry.GlobalScope.ElementsByBrowser.ContainsKey(browser.Identifier))
				{
					BrowserRegistry.GlobalScope.ElementsByBrowser.Add(browser.Identifier, rootElement);
				}
				else
				{
					BrowserRegistry.GlobalScope.ElementsByBrowser[browser.Identifier] = rootElement;
				}
				path = GetResourceString(2144);
				rootElement.IndexPath = path;
				BuildElementTree(root, rootElement, path);
				BrowserRegistry.GlobalScope.IsLoaded = true;
				break;
			}
			case MessageKind.BindEvents:
				root = document.Root;
				path = GetResourceString(2144);
				BindListeners(root, path, new ElementListenerHost(binding.GetListener()));
				BrowserRegistry.GlobalScope.IsLoaded = true;
				break;
			}
			messageKind = MessageKind.None;
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public void BindListeners(CefDomNode node, string path, ElementListenerHost listenerHost)
		{
			if (!node.HasChildren)
			{
				return;
			}
			CefDomNode child = node.FirstChild;
			for (int index = 0; child != null; index++)
			{
				// With root path P and separator S, the third child gets P S 2 and its first child
				// gets P S 2 S 0, matching the paths BuildElementTree assigns.
				string childPath = string.Concat(path, GetResourceString(2150), index.ToString());
				// When a child's path equals the binding id, the listener is attached to that child
				// for the binding's event, and the remaining siblings at this level are skipped. The
				// caller's level continues with its own next sibling.
				if (childPath == binding.id)
				{
					child.AddEventListener(binding.GetLabel(), listenerHost, false);
					return;
				}
				BindListeners(child, childPath, listenerHost);
				child = child.NextSibling;
				// From the second child on, pending UI messages are pumped on each step, so other
				// code can run in the middle of the walk.
				if (index > 0)
				{
					Application.DoEvents();
				}
			}
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		public void BuildElementTree(CefDomNode node, Ellenor.Core.CwbElement parent, string path)
		{
			if (!node.HasChildren)
			{
				return;
			}
			CefDomNode child = node.FirstChild;
			for (int index = 0; child != null; index++)
			{
				Ellenor.Core.CwbElement element = CreateElement(child);
				// Each child's path extends its parent's path, and the recursion passes it down so
				// that every descendant is numbered.
				element.IndexPath = string.Concat(path, GetResourceString(2150), index.ToString());
				parent.ChildElements.Add(element);
				BuildElementTree(child, element, element.IndexPath);
				child = child.NextSibling;
				if (index > 0)
				{
					Application.DoEvents();
				}
			}
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		private Ellenor.Core.CwbElement CreateElement(CefDomNode node)
		{
			string id = string.Empty;
			// The id stays empty when the node has no id attribute.
			if (node.HasAttribute(GetResourceString(2156)))
			{
				id = node.GetAttribute(GetResourceString(2156));
			}
			Ellenor.Core.CwbElement element = new Ellenor.Core.CwbElement(browser, id, node.ElementTagName, node.GetAttribute(GetResourceString(2028)), node.IsElement, node.IsEditable, node.HasChildren, node.InnerText, node.HasAttributes);
			// Every attribute is copied into the element's Attributes through the ICollection Add,
			// and the enumerator is disposed even if a copy throws.
			IEnumerator<KeyValuePair<string, string>> enumerator = node.GetAttributes().GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					KeyValuePair<string, string> attribute = enumerator.Current;
					((ICollection<KeyValuePair<string, string>>)element.Attributes).Add(attribute);
				}
			}
			finally
			{
				if (enumerator != null)
				{
					enumerator.Dispose();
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
		internal static void InitializeRuntime()
		{
			Diagnostics.BootstrapHolder.Initialize();
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static string GetResourceString(int id)
		{
			return global::ProcessMessages.StringTable.GetString(id);
		}
		[MethodImpl(MethodImplOptions.NoInlining)]
		internal static void InitializeStatics()
		{
			Bootstrap.Bootstrap.Initialize();
		}
	}
}
