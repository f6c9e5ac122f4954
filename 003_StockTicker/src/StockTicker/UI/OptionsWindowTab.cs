/*
 * Base class for the options window's tabs. Subclasses override the load, save, validation and
 * change hooks, which do nothing here and always allow saving. Each tab holds at most one floating
 * error popup, which the window hides when another tab becomes active.
 */
namespace StockTicker.UI
{
    using System.Collections.Generic;
    using System.Windows.Forms;
    using StockTicker.Components;

    using StockTicker.Controls;
    using StockTicker.Utility;

    public class OptionsWindowTab : CustomTab
    {
        public OptionsWindowTab()
        {
        }

        public virtual void LoadSettings(Settings settings, ComponentManager componentManager)
        {
        }

        public virtual void SaveSettings(Settings settings, ComponentManager componentManager)
        {
        }

        public virtual bool CanSave()
        {
            return true;
        }

        public virtual void SettingChanged(object sender, List<string> names)
        {
        }

        public FloatingErrorForm ErrorForm
        {
            get;
            set;
        }

        public void ShowErrorForm(Control control, string errorMessage)
        {
            if (this.ErrorForm != null)
            {
                this.ErrorForm.Dispose();
            }

            // The old popup is disposed first, so repeated errors replace each other instead of
            // stacking up.
            this.ErrorForm = new FloatingErrorForm(control, errorMessage);
            this.ErrorForm.Show();
        }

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
