using System;
using System.Drawing;
using System.Windows.Forms;
using StockTicker.Components;
using StockTicker.Utility;

namespace StockTicker.UI
{
    /// <summary>
    /// Owns one window and keeps its position, size and visibility in Settings, under
    /// "&lt;window type&gt;:Left", ":Top", ":Width", ":Height" and ":Visible". Position and size are
    /// stored whenever the window moves or is resized; visibility when SaveWindowVisibility is
    /// called.
    /// </summary>
    public class WindowController<T> : IComponent where T : Form
    {
        protected Settings settings;
        private T form;

        public WindowController(Settings settings)
        {
            if (settings == null)
                throw new ArgumentNullException("settings");
            this.settings = settings;
        }

        /// <summary>
        /// The window; a subclass sets it once, in its constructor.
        /// </summary>
        protected T window
        {
            get { return form; }
            set
            {
                form = value;
                form.LocationChanged += delegate { SaveWindowBounds(); };
                form.SizeChanged += delegate { SaveWindowBounds(); };
            }
        }

        public virtual bool Visible
        {
            get { return window.Visible; }
            set
            {
                if (value)
                {
                    window.Show();
                    BringToFront();
                }
                else
                {
                    window.Hide();
                }
            }
        }

        public virtual void Show()
        {
            Visible = true;
        }

        public void BringToFront()
        {
            if (window.WindowState == FormWindowState.Minimized)
                window.WindowState = FormWindowState.Normal;
            window.BringToFront();
            window.Activate();
        }

        public bool AlwaysOnTop
        {
            set { window.TopMost = value; }
        }

        public bool HasSavedPosition
        {
            get { return settings.HasSetting(Key("Left")) && settings.HasSetting(Key("Top")); }
        }

        public bool HasSavedSize
        {
            get { return settings.HasSetting(Key("Width")) && settings.HasSetting(Key("Height")); }
        }

        public bool HasSavedVisibility
        {
            get { return settings.HasSetting(Key("Visible")); }
        }

        /// <summary>
        /// Moves the window to its saved position, if there is one.
        /// </summary>
        public void LoadWindowPosition()
        {
            if (!HasSavedPosition)
                return;
            window.StartPosition = FormStartPosition.Manual;
            window.Location = new Point(settings.Get<int>(Key("Left")), settings.Get<int>(Key("Top")));
        }

        public void LoadWindowSize()
        {
            if (HasSavedSize)
                window.Size = new Size(settings.Get<int>(Key("Width")), settings.Get<int>(Key("Height")));
        }

        public void LoadWindowVisibility()
        {
            if (HasSavedVisibility)
                Visible = settings.Get<bool>(Key("Visible"));
        }

        public void SaveWindowVisibility()
        {
            settings.Set(Key("Visible"), window.Visible);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing && window != null)
                window.Dispose();
        }

        private void SaveWindowBounds()
        {
            if (!window.Visible || window.WindowState != FormWindowState.Normal)
                return;
            settings.Set(Key("Left"), window.Left);
            settings.Set(Key("Top"), window.Top);
            settings.Set(Key("Width"), window.Width);
            settings.Set(Key("Height"), window.Height);
        }

        private static string Key(string name)
        {
            return typeof(T).Name + ":" + name;
        }
    }
}
