using System;
using Cef3;
using Ellenor;

/// <summary>
/// The DOM event listener that PageVisitor attaches to a bound element: the engine calls it for
/// the binding's event, and it calls the stored listener with the element as sender.
/// </summary>
internal class ElementListenerHost : CefDomEventListener
{
    private ChromeWebBrowser.TCallBackElementEventListener m_Listener;

    public ElementListenerHost(ChromeWebBrowser.TCallBackElementEventListener listener)
    {
        m_Listener = listener;
    }

    protected override void HandleEvent(CefDomEvent e)
    {
        m_Listener(e.Target, EventArgs.Empty);
    }

    /// <summary>Hosts of one listener are the same listener, so the element keeps it once however many frames visit it.</summary>
    public override bool Equals(object obj)
    {
        ElementListenerHost other = obj as ElementListenerHost;
        return other != null && Equals(other.m_Listener, m_Listener);
    }

    public override int GetHashCode()
    {
        return m_Listener == null ? 0 : m_Listener.GetHashCode();
    }
}
