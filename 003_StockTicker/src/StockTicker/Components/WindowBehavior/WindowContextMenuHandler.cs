/*
 * Adds a right-click menu to a form, with two checkable items that toggle the paused and locked
 * settings. The check marks are refreshed from the settings each time the menu opens. Each click
 * flips the stored boolean, so the settings object holds the state and the menu items only reflect
 * it.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using StockTicker.UI;
using StockTicker.Utility;


namespace StockTicker.Components.WindowBehavior
{
    public class WindowContextMenuHandler : WindowBehaviorBase
    {
        readonly ContextMenuStrip _theMenu;
        readonly ToolStripMenuItem _pauseItem;
        readonly ToolStripMenuItem _lockItem;

        public WindowContextMenuHandler(Form form, WindowBehaviorManager.ExclusiveWindowLock windowLock, Settings settings)
            : base(form, windowLock, settings)
        {
            _theMenu = new ContextMenuStrip();

            _pauseItem = new ToolStripMenuItem("Paused");
            _pauseItem.Click += OnPauseItemClick;
            _pauseItem.Width = 100;

            _theMenu.Items.Add(_pauseItem);

            _lockItem = new ToolStripMenuItem("Locked");
            _lockItem.Click += OnLockItemClick;
            _lockItem.Width = 100;
            _theMenu.Items.Add(_lockItem);

            _theMenu.Opening += OnMenuOpening;
        }

        /// <summary>
        /// The items' own Checked state is not kept between openings, so the marks follow changes
        /// made to these settings from anywhere else.
        /// </summary>
        void OnMenuOpening(object sender, CancelEventArgs e)
        {
            _pauseItem.Checked = settings.Get<bool>(TickerWindow.PausedSetting);
            _lockItem.Checked = settings.Get<bool>(TickerWindow.LockedSetting);
        }

        private void OnLockItemClick(object sender, EventArgs e)
        {
            // Flips the stored value, so false becomes true and true becomes false. The check mark
            // shows the new value the next time the menu opens.
            settings.Set(TickerWindow.LockedSetting, !settings.Get<bool>(TickerWindow.LockedSetting));
        }

        private void OnPauseItemClick(object sender, EventArgs e)
        {
            settings.Set(TickerWindow.PausedSetting, !settings.Get<bool>(TickerWindow.PausedSetting));
        }

        protected override void OnFormMouseDown(object sender, MouseEventArgs e)
        {
            // e.Location is in the form's client coordinates, which matches Show(form, point). The
            // base handler still runs for every button.
            if (e.Button == MouseButtons.Right)
            {
                _theMenu.Show(form, e.Location);
            }
            base.OnFormMouseDown(sender, e);
        }

        protected override void Dispose(bool disposing)
        {
            // Only the menu is created and owned here; everything else is left to the base class.
            if (disposing)
            {
                _theMenu.Dispose();
            }
            base.Dispose(disposing);
        }

    }
}
