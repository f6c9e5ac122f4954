/*
 * Puts the application's icon in the Windows notification area, with a context menu built from
 * every registered IPC command, so tray clicks go through the same command handler as other IPC
 * input. Before the menu opens, its check and visibility states are refreshed from components
 * fetched through the shared ComponentManager. Double-clicking the icon shows and raises the
 * ticker window, and notifier messages appear as warning balloon tips. Dispose releases the menu
 * and the icon.
 */
using StockTicker.Components;
using StockTicker.Components.IPCService;
using StockTicker.Components.Notification;
using StockTicker.Utility;
using System;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;

namespace StockTicker.UI
{
    /// <summary>
    /// System tray icon and context menu
    /// </summary>
    public class SystemTrayIcon : IComponent, IDisposable
    {
        private NotifyIcon _notifyIcon;
        private ContextMenu _contextMenu;
        private ComponentManager _componentManager;

        private MenuItem _menuItemAlwaysOnTop;

        public SystemTrayIcon(Settings settings, ComponentManager componentManager)
        {
            _componentManager = componentManager;

            // Looks up resources by the base name "SystemTrayIcon" in this assembly; the tray icon
            // image is read from it further down.
            ResourceManager resources = new ResourceManager("SystemTrayIcon", GetType().Assembly);


            _contextMenu = new ContextMenu();

            foreach (IPCCommand command in IPCCommandManager.Commands.Values)
            {
                MenuItem menu = new MenuItem(command.Description);
                // Copying the key into a local declared inside the loop gives each click handler
                // its own key rather than one shared loop value.
                string key = command.Key;
                // The key is also stored in Tag so the Popup handler can pick out the "/show",
                // "/togglePortfolio" and "/license" items.
                menu.Tag = key;
                // Each click builds a new IPCCommandManager and passes only the key, so the menu
                // keeps no command state of its own.
                menu.Click += delegate { new IPCCommandManager().HandleCommand(key); };
                _contextMenu.MenuItems.Add(menu);
            }

            // Intercept when the menu is popping to update the checked state of the items, because
            // the checked state can be changed by other means than the system tray
            _contextMenu.Popup += delegate
                {
                    foreach (MenuItem menuItem in _contextMenu.MenuItems)
                    {
                        // The cast is valid because every item in this menu has its Tag set to a
                        // string key in the loop above.
                        if ((string)menuItem.Tag == "/show")
                        {
                            menuItem.Checked = _componentManager.Get<TickerWindowController>().Visible;
                        }
                        else if ((string)menuItem.Tag == "/togglePortfolio")
                        {
                            menuItem.Checked = _componentManager.Get<PortfolioViewController>().Visible;
                        }
                        else if ((string)menuItem.Tag == "/license")
                        {
                            // The license entry shows only while the user is unlicensed.
                            menuItem.Visible = !LicenseKey.IsUserLicensed();
                        }
                    }
                };

            _notifyIcon = new NotifyIcon();
            _notifyIcon.ContextMenu = _contextMenu;
            _notifyIcon.Text = ProductInfo.GetName();
            _notifyIcon.Icon = (Icon)resources.GetObject("TickerIcon.Icon");
            // The icon appears in the tray as soon as Visible is set, without waiting for any
            // window.
            _notifyIcon.Visible = true;
            _notifyIcon.DoubleClick += new EventHandler(_HandleDoubleClick);

            _componentManager.Get<Notifier>().Notify += delegate(object sender, NotificationEventArgs e)
                {
                    // Every notifier message is shown for 5000 ms under a license warning title,
                    // whatever its text.
                    _notifyIcon.ShowBalloonTip(5000, ProductInfo.GetName() + " - License warning", e.Message, ToolTipIcon.Warning);
                };
        }

        private void _HandleDoubleClick(object sender, EventArgs e)
        {
            _componentManager.Get<TickerWindowController>().Visible = true;
            _componentManager.Get<TickerWindowController>().BringToFront();
        }

        private void _HandleLicenseClick(object sender, EventArgs e)
        {
            _componentManager.Get<LicenseKeyWindowController>().Visible = true;
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only managed objects are held, so the call does nothing when disposing is false.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_menuItemAlwaysOnTop != null)
                {
                    _menuItemAlwaysOnTop.Dispose();
                }

                if (_contextMenu != null)
                {
                    _contextMenu.Dispose();
                }

                if (_notifyIcon != null)
                {
                    // Clearing the field after disposal makes a second Dispose call skip the icon.
                    _notifyIcon.Dispose();
                    _notifyIcon = null;
                }
            }
        }
    }
}
