using System.Windows.Forms;
using Cef3;
namespace Downloads
{
    class DownloadEventHandler : Cef3.CefDownloadHandler
    {
private object owner;

public DownloadEventHandler(Ellenor.ChromeWebBrowser browser)
{
// The constructor only accepts ChromeWebBrowser, so the later casts always succeed.
owner = browser;
}

protected override void OnBeforeDownload(Cef3.CefBrowser browser, Cef3.CefDownloadItem downloadItem, string suggestedName, Cef3.CefBeforeDownloadCallback callback)
{
// True shows the save dialog, prefilled with the suggested name, before the owner is notified.
callback.Continue(suggestedName, true);
base.OnBeforeDownload(browser, downloadItem, suggestedName, callback);
((Ellenor.ChromeWebBrowser)owner).jpKPMTXq3();
}

protected override void OnDownloadUpdated(Cef3.CefBrowser browser, Cef3.CefDownloadItem downloadItem, Cef3.CefDownloadItemCallback callback)
{
base.OnDownloadUpdated(browser, downloadItem, callback);
((Ellenor.ChromeWebBrowser)owner).LDgZvpg8D(downloadItem.TotalBytes, downloadItem.ReceivedBytes, downloadItem.CurrentSpeed, downloadItem.PercentComplete, downloadItem.Url, downloadItem.SuggestedFileName, downloadItem.MimeType, downloadItem.IsComplete, downloadItem.IsInProgress);
}
}
}
