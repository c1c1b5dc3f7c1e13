/*
 * Copies the WinForms ContextMenu of a ChromeWebBrowser into the CEF menu each time it opens, and
 * sends a chosen command back to the matching MenuItem. OnBeforeContextMenu rebuilds m_MenuItems,
 * pairing each MenuItem with a command id, and OnContextMenuCommand looks that id up there and
 * calls PerformClick.
 */
using System;
using System.Windows.Forms;
using Cef3;
using Ellenor;

internal class ChromeContextMenu : CefContextMenuHandler
{
    ChromeWebBrowser m_Browser;
    System.Collections.Generic.List<MenuEntry> m_MenuItems = new System.Collections.Generic.List<MenuEntry>();

    public ChromeContextMenu(ChromeWebBrowser Browser)
    {
        m_Browser = Browser;
    }

    protected override void OnBeforeContextMenu(CefBrowser browser, CefFrame frame, CefContextMenuParams parameters, CefMenuModel model)
    {
        // Ids start at 1001 and rise by one per item, separators included, so the third item gets
        // 1003 whatever its kind.
        Int32 i = 1001;

        if (m_Browser.ShowDefContextMenu == false)
        {
            model.Clear();
        }

        // Cleared so commands match only the menu just built.
        m_MenuItems.Clear();

        ContextMenu menu = m_Browser.ContextMenu;

        if (menu != null)
        {
            foreach (MenuItem item in menu.MenuItems)
            {
                MenuEntry m = new MenuEntry();
                m.Tag = item;
                m_MenuItems.Add(m);

                // An item whose text is "-" becomes a separator but still uses up an id.
                if (item.Text == "-")
                {
                    model.AddSeparator();
                }
                else
                {
                    model.AddItem(i, item.Text);
                }

                m.CommandId = i;
                i++;
            }
        }

        base.OnBeforeContextMenu(browser, frame, parameters, model);
    }

    protected override bool OnContextMenuCommand(CefBrowser browser, CefFrame frame, CefContextMenuParams parameters, Int32 command_id, CefEventFlags eventFlags)
    {
        foreach (MenuEntry item in m_MenuItems)
        {
            if (item.CommandId == command_id)
            {
                ((MenuItem)item.Tag).PerformClick();
                break;
            }
        }

        return base.OnContextMenuCommand(browser, frame, parameters, command_id, eventFlags);
    }
}
