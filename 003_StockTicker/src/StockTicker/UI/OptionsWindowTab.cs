namespace StockTicker.UI
{
    using System.Windows.Forms;

    using StockTicker.Controls;
    using StockTicker.Utility;

    public class OptionsWindowTab : CustomTab
    {
        public OptionsWindowTab()
        {
        }

        public FloatingErrorForm ErrorForm
        {
            get;
            set;
        }

        /// <summary>
        /// Each tab holds at most one error form. A previous one is disposed before the new one is
        /// shown.
        /// </summary>
        public void ShowErrorForm(Control control, string errorMessage)
        {
            if (this.ErrorForm != null)
            {
                this.ErrorForm.Dispose();
            }

            this.ErrorForm = new FloatingErrorForm(control, errorMessage);
            this.ErrorForm.Show();
        }

        /// <summary>
        /// Does nothing when no error form is showing, so it can be called on every inactive tab.
        /// </summary>
        public void HideErrorForm()
        {
            if (this.ErrorForm != null)
            {
                this.ErrorForm.Dispose();
                this.ErrorForm = null;
            }
        }
    }
}
