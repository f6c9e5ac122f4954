/*
 * Connects the portfolio window to the quote retriever and the settings store. The constructor
 * writes default settings, normalises the stored font face, places the window and wires the
 * window's events to other components. After that, every quote batch from the retriever reaches
 * the window through UpdateUI, and every settings change is turned into calls on window
 * properties. Dispose removes both subscriptions.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using StockTicker.Utility;
using StockTicker.Components;
using StockTicker.Components.QuoteRetriever;
using NLog;
using System.Drawing;

namespace StockTicker.UI
{
    public class PortfolioViewController : WindowController<PortfolioView>
    {
        #region Fields

        // Logger

        private static Logger logger = LogManager.GetCurrentClassLogger();
        /// <summary>
        /// Kept so that Dispose can unsubscribe from the same instance it subscribed to.
        /// </summary>
        private QuoteRetriever quoteRetriever;

        // Quotes

        private List<Quote> quotes;

        #endregion

        #region Constructor

        public PortfolioViewController(Settings settings, ComponentManager componentManager)
            : base(settings)
        {
            // init quote list
            quotes = new List<Quote>();

            // create window
            window = new PortfolioView();

            // get/subscribe to quote retriever
            quoteRetriever = componentManager.Get<QuoteRetriever>();
            quoteRetriever.OnQuotesRetrieved += quoteRetriever_OnQuotesRetrieved;

            // subscribe to setting changed events
            this.settings.SettingChanged += settings_SettingChanged;

            // default values
            this.settings.SetIfNonexistent<string>(PortfolioView.ColumnsString, PortfolioView.DefaultColumns);
            // Colours are stored as ARGB ints. Color.FromArgb(0, 0, 20).ToArgb() has alpha 255 and
            // gives 0xFF000014, which settings_SettingChanged turns back into a Color with
            // FromArgb.
            this.settings.SetIfNonexistent<int>(PortfolioView.ForegroundColorSetting, Color.Gray.ToArgb());
            this.settings.SetIfNonexistent<int>(PortfolioView.BackgroundColorSetting, Color.FromArgb(0, 0, 20).ToArgb());
            this.settings.SetIfNonexistent<int>(PortfolioView.ErrorColorSetting, Color.Yellow.ToArgb());
            this.settings.SetIfNonexistent<bool>(PortfolioView.AlwaysOnTopSetting, false);

            // this is necessary because serializing Settings removes anything in the font face (?)
            // also copy face name to font name as well
            this.settings.SetIfNonexistent<int>(PortfolioView.FontSizeSetting, 9);
            // Arial is kept when no font is stored or when the stored one cannot be built.
            string defFaceName = "Arial";
            if (this.settings.HasSetting(PortfolioView.FontSetting))
            {
                try
                {
                    // The Font constructor substitutes a face when the named family is not
                    // installed, and Name reports the face actually used. The stored int size is
                    // passed as the em size.
                    using (System.Drawing.Font temp = new System.Drawing.Font(this.settings.Get<string>(PortfolioView.FontSetting), this.settings.Get<int>(PortfolioView.FontSizeSetting)))
                    {
                        defFaceName = temp.Name;
                    }
                }
                catch (ArgumentException e)
                {
                    logger.WarnException("Failed to load the font specified for the quote window. Ignoring it and using default value.", e);
                }
            }
            // Written even when a font was already stored, so the setting holds either the
            // resolved face name or the default.
            this.settings.Set<string>(PortfolioView.FontSetting, defFaceName);

            // A manual start position is needed for the Location set below, or by
            // LoadWindowPosition, to take effect when the form is shown.
            window.StartPosition = FormStartPosition.Manual;
            // if we have a saved position, move to that
            // that's all that needs to be done, as the components are automatically arranged
            if (HasSavedPosition)
            {
                LoadWindowPosition();
            }
            // otherwise we go in the bottom right corner
            else
            {
                Point p = new Point();
                // This lines the window's right and bottom edges up with the primary screen's
                // working area, which excludes the taskbar. For example, a 1920-wide area and a
                // 600-wide window give X = 1320.
                p.X = Screen.PrimaryScreen.WorkingArea.Right - window.Width;
                p.Y = Screen.PrimaryScreen.WorkingArea.Bottom - window.Height;
                window.Location = p;
            }

            // show stocks button
            window.StocksButtonClick += (sender, e) =>
            {
                // The stocks window's controller is looked up in the component manager at click
                // time, and setting Visible shows that window.
                componentManager.Get<StocksWindowController>().Visible = true;
            };

            // open URLs
            window.OnQuoteDoubleClicked += (sender, e) =>
                {
                    // The view raises this event with the Quote as sender, which is why sender is
                    // cast back to Quote.
                    componentManager.Get<QuoteRetriever>().OpenQuoteInWebBrowser(sender as Quote);
                };

            // load the size and visibility
            if(this.HasSavedSize)
            {
                LoadWindowSize();
            }
            if (this.HasSavedVisibility)
            {
                LoadWindowVisibility();
            }
        }

        #endregion

        #region UI Updating

        private void quoteRetriever_OnQuotesRetrieved(object sender, StockTicker.Components.QuoteRetriever.QuotesRetrievedEventArgs e)
        {
            UpdateUI(e);
        }

        #endregion

        #region Save

        public void SaveWindowVisibility()
        {
            // Makes the base class's visibility save callable on this controller.
            base.SaveWindowVisibility();
        }

        #endregion

        #region Dispose

        protected override void Dispose(bool disposing)
        {
            // unsubscribe to setting change events
            if (disposing && settings != null)
            {
                // Both handlers are removed only when disposing, which drops the references the
                // settings object and the retriever hold to this controller.
                settings.SettingChanged -= new Settings.SettingChangedHandler(settings_SettingChanged);
                quoteRetriever.OnQuotesRetrieved -= quoteRetriever_OnQuotesRetrieved;
            }

            base.Dispose(disposing);
        }

        #endregion

        #region Settings Changed Send

        private void settings_SettingChanged(object sender, List<string> names)
        {
            // Each name is checked on its own, so one notification that lists several names
            // applies all of them. The font is rebuilt through FontUtils.GetValidFont when either
            // the face or the size changes.
            if (names.Contains(PortfolioView.AlwaysOnTopSetting))
            {
                this.AlwaysOnTop = settings.Get<bool>(PortfolioView.AlwaysOnTopSetting);
            }
            if (names.Contains(PortfolioView.BackgroundColorSetting))
            {
                window.GridBackColor = System.Drawing.Color.FromArgb(settings.Get<int>(PortfolioView.BackgroundColorSetting));
            }
            if (names.Contains(PortfolioView.ForegroundColorSetting))
            {
                window.GridForeColor = System.Drawing.Color.FromArgb(settings.Get<int>(PortfolioView.ForegroundColorSetting));
            }
            if (names.Contains(PortfolioView.ErrorColorSetting))
            {
                window.GridErrorColor = System.Drawing.Color.FromArgb(settings.Get<int>(PortfolioView.ErrorColorSetting));
            }
            if (names.Contains(PortfolioView.FontSetting) || names.Contains(PortfolioView.FontSizeSetting))
            {
                string faceName = settings.Get<string>(PortfolioView.FontSetting);
                int size = settings.Get<int>(PortfolioView.FontSizeSetting);
                window.GridFont = FontUtils.GetValidFont(faceName, size);
            }
            if (names.Contains(PortfolioView.ColumnsString))
            {
                window.SetColumns(settings.Get<string>(PortfolioView.ColumnsString));
            }
        }

        #endregion

        #region UI Updating

        private void UpdateUI(QuotesRetrievedEventArgs e)
        {
            // Both values come from the same retrieval event, and Time updates the label before
            // Quotes refreshes the grid.
            window.Time = e.Time;
            window.Quotes = e.Quotes;
        }

        #endregion
    }
}
