using System;
using System.Windows.Forms;

namespace StockTicker.Controls
{
    /// <summary>
    /// One page of a CustomTabControl; its Title is the tab's caption.
    /// </summary>
    public class CustomTab : UserControl
    {
        private string title = string.Empty;

        public event EventHandler TitleChanged;

        public string Title
        {
            get { return title; }
            set
            {
                title = value ?? string.Empty;
                if (TitleChanged != null)
                    TitleChanged(this, EventArgs.Empty);
            }
        }
    }
}
