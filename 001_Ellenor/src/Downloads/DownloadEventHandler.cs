/*
 * Accepts each download under its suggested file name and reports progress to the owning
 * ChromeWebBrowser. OnBeforeDownload continues the download, then notifies the owner;
 * OnDownloadUpdated hands the owner the item's sizes, speed, percentage, URL, name, MIME type and
 * completion flags as plain values.
 */
using System.Windows.Forms;
using Cef3;
namespace Downloads
{
    class DownloadEventHandler : Cef3.CefDownloadHandler
    {
private Ellenor.ChromeWebBrowser owner;

public DownloadEventHandler(Ellenor.ChromeWebBrowser browser)
{
owner = browser;
}

protected override void OnBeforeDownload(Cef3.CefBrowser browser, Cef3.CefDownloadItem downloadItem, string suggestedName, Cef3.CefBeforeDownloadCallback callback)
{
// The true argument is CEF's showDialog flag, so a save dialog is offered with the suggested name
// prefilled.
callback.Continue(suggestedName, true);
base.OnBeforeDownload(browser, downloadItem, suggestedName, callback);
owner.OnBeforeDownload();
}

protected override void OnDownloadUpdated(Cef3.CefBrowser browser, Cef3.CefDownloadItem downloadItem, Cef3.CefDownloadItemCallback callback)
{
base.OnDownloadUpdated(browser, downloadItem, callback);
owner.OnDownloadUpdated(downloadItem.TotalBytes, downloadItem.ReceivedBytes, downloadItem.CurrentSpeed, downloadItem.PercentComplete, downloadItem.Url, downloadItem.SuggestedFileName, downloadItem.MimeType, downloadItem.IsComplete, downloadItem.IsInProgress);
}
}
}
