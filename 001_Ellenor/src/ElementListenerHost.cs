using Ellenor;

internal class ElementListenerHost
{
    private ChromeWebBrowser.TCallBackElementEventListener m_Listener;

    public ElementListenerHost(ChromeWebBrowser.TCallBackElementEventListener listener)
    {
        m_Listener = listener;
    }
}
