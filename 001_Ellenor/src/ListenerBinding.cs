/*
 * Holds one binding record: an id, a label and an element event listener callback, each read and
 * written through plain accessors with no checks.
 */
using Ellenor;

internal class ListenerBinding
{
    private string m_Label;
    private ChromeWebBrowser.TCallBackElementEventListener m_Listener;

    public string id { get; set; }

    public string GetLabel()
    {
        return m_Label;
    }

    public void SetLabel(string label)
    {
        m_Label = label;
    }

    public ChromeWebBrowser.TCallBackElementEventListener GetListener()
    {
        return m_Listener;
    }

    public void SetListener(ChromeWebBrowser.TCallBackElementEventListener listener)
    {
        m_Listener = listener;
    }
}
