/*
 * Moves the ticker window's settings into the tab's controls and back again. LoadSettings reads
 * each setting and sets the sliders, check boxes, color panels and font pickers. SaveSettings
 * writes them back under the same keys. The quote format string is read by looking for each token
 * anywhere in it, and it is rebuilt on save in one fixed order. CanSave bound-checks the typed
 * font size, which SaveSettings later parses without a check, so CanSave has to pass before a
 * save.
 */
namespace StockTicker.UI {
    /// <summary>
    /// Defines the options tab where a user can set ticker colors,
    /// fonts, quote content and other basic options
    /// </summary>
    public partial class TickerOptionsControl : OptionsWindowTab {
        /// <summary>
        /// Create a new TickerOptionsControl object. 
        /// </summary>
        public TickerOptionsControl() {
            InitializeComponent();
            // Set after InitializeComponent, so this color replaces whatever background the
            // designer code set.
            this.BackColor = Utility.GraphicsObjects.PanelBackgroundColor;
            Title = Localization.Interface.TickerOptionsTabTitle;
        }

        /// <summary>
        /// Update this widget with the current settings.
        /// </summary>
        /// <param name="settings">Settings object</param>
        public override void LoadSettings(Utility.Settings settings, Components.ComponentManager componentManager) {
            if (settings == null) {
                // Thrown before any control is touched, so a null argument leaves the tab
                // unchanged.
                throw new System.ArgumentNullException(Localization.Errors.ErrorSettingsNull);
            }

            // Ticker settings
            int speed = settings.Get<int>(TickerWindow.ScrollSpeedSetting);
            bool alwaysOnTop = settings.Get<bool>(TickerWindow.AlwaysOnTopSetting);
            // Colors are stored as packed ARGB integers; SaveSettings writes them with ToArgb, so
            // a color round-trips exactly, alpha included.
            System.Drawing.Color foreColor = System.Drawing.Color.FromArgb(settings.Get<int>(TickerWindow.ForegroundColorSetting));
            System.Drawing.Color backColor = System.Drawing.Color.FromArgb(settings.Get<int>(TickerWindow.BackgroundColorSetting));
            var errorColor = System.Drawing.Color.FromArgb(settings.Get<int>(TickerWindow.ErrorColorSetting));
            int opacity = settings.Get<int>(TickerWindow.OpacitySetting);
            string fontName = settings.Get<string>(TickerWindow.FontSetting);
            int fontSize = settings.Get<int>(TickerWindow.FontSizeSetting);
            // Built only so the font picker can preselect the stored face; the size goes to the
            // size combo box separately.
            System.Drawing.Font drawFont = new System.Drawing.Font(fontName, fontSize);

            sliderScrollSpeed.Value = speed;
            checkBoxAlwaysOnTop.Checked = alwaysOnTop;
            panelForeground.BackColor = foreColor;
            panelBackground.BackColor = backColor;
            sliderOpacity.Value = opacity;
            panelError.BackColor = errorColor;

            // Parse this quote
            var formatString = settings.Get<string>(TickerWindow.QuoteFormatSetting);
            // When the stored format begins with the tab delimiter, every tab delimiter is swapped
            // for the pipe delimiter before the token checks below.
            if (formatString.StartsWith(Utility.QuoteFormatter.TabDelimiter)) {
                formatString = formatString.Replace(Utility.QuoteFormatter.TabDelimiter, Utility.QuoteFormatter.PipeDelimiter);
            }

            // A box is ticked when its token occurs anywhere in the string. Order and separators
            // are ignored, so a format written in any order still loads.
            checkBoxPrice.Checked = formatString.Contains(Utility.QuoteFormatter.Price);
            checkBoxChangeAmount.Checked = formatString.Contains(Utility.QuoteFormatter.AmountChange);
            checkBoxVolume.Checked = formatString.Contains(Utility.QuoteFormatter.Volume);
            checkBoxChangePercentage.Checked = formatString.Contains(Utility.QuoteFormatter.PercentChange);
            checkBoxCompanyName.Checked = formatString.Contains(Utility.QuoteFormatter.CompanyName);
            checkBoxSymbol.Checked = formatString.Contains(Utility.QuoteFormatter.Symbol);
            checkBoxDirection.Checked = formatString.Contains(Utility.QuoteFormatter.Direction);
            checkBoxNote.Checked = formatString.Contains(Utility.QuoteFormatter.Note);

            // Font settings
            comboBoxFontSize.SelectedItem = fontSize.ToString();
            comboBoxFonts.SelectedFont = drawFont;
            checkBoxAntialias.Checked = settings.Get<bool>(TickerWindow.AntialiasSetting);
        }

        /// <summary>
        /// Save the current settings.
        /// </summary>
        /// <param name="settings">Settings object</param>
        public override void SaveSettings(Utility.Settings settings, Components.ComponentManager componentManager) {
            if (settings == null) {
                throw new System.ArgumentNullException(Localization.Errors.ErrorSettingsNull);
            }

            // Validated by CanSave()
            settings.Set(TickerWindow.ScrollSpeedSetting, sliderScrollSpeed.Value);
            settings.Set<bool>(TickerWindow.AlwaysOnTopSetting, checkBoxAlwaysOnTop.Checked);
            settings.Set(TickerWindow.ForegroundColorSetting, panelForeground.BackColor.ToArgb());
            settings.Set(TickerWindow.BackgroundColorSetting, panelBackground.BackColor.ToArgb());
            settings.Set(TickerWindow.ErrorColorSetting, panelError.BackColor.ToArgb());
            settings.Set(TickerWindow.OpacitySetting, sliderOpacity.Value);
            // With no face selected, the font setting is left as it was instead of being cleared.
            if (comboBoxFonts.SelectedFont != null) {
                settings.Set(TickerWindow.FontSetting, comboBoxFonts.SelectedFont.Name);
            }
            // int.Parse throws on text that isn't a number, so this line relies on CanSave having
            // accepted the same text first.
            settings.Set(TickerWindow.FontSizeSetting, int.Parse(comboBoxFontSize.Text));

            // Create quote formatter
            var formatString = string.Empty;
            // Tokens are joined with no separator, in the order symbol, company, price, change,
            // direction, percent, volume, note. For example, ticking Price and Symbol saves the
            // Symbol token followed by the Price token, whatever order the loaded string had.
            if (checkBoxSymbol.Checked) {
                formatString += Utility.QuoteFormatter.Symbol;
            }
            if (checkBoxCompanyName.Checked) {
                formatString += Utility.QuoteFormatter.CompanyName;
            }
            if (checkBoxPrice.Checked) {
                formatString += Utility.QuoteFormatter.Price;
            }

            if (checkBoxChangeAmount.Checked) {
                formatString += Utility.QuoteFormatter.AmountChange;
            }

            if (checkBoxDirection.Checked) {
                formatString += Utility.QuoteFormatter.Direction;
            }

            if (checkBoxChangePercentage.Checked) {
                formatString += Utility.QuoteFormatter.PercentChange;
            }

            if (checkBoxVolume.Checked) {
                formatString += Utility.QuoteFormatter.Volume;
            }

            if (checkBoxNote.Checked) {
                formatString += Utility.QuoteFormatter.Note;
            }

            settings.Set(TickerWindow.QuoteFormatSetting, formatString);
            settings.Set(TickerWindow.AntialiasSetting, checkBoxAntialias.Checked);
        }

        /// <summary>
        /// The dialog starts at the panel's current color, so Cancel leaves it unchanged. The
        /// foreground panel uses an inline handler in the designer code that does the same thing.
        /// </summary>
        private void PanelBackgroundClick(object sender, System.EventArgs e) {
            colorDialog.Color = panelBackground.BackColor;
            if (colorDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK) {
                panelBackground.BackColor = colorDialog.Color;
            }
        }

        private void PanelErrorClick(object sender, System.EventArgs e) {
            colorDialog.Color = panelError.BackColor;
            if (colorDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK) {
                panelError.BackColor = colorDialog.Color;
            }
        }

        /// <summary>
        /// Check if the widget can save or not.
        /// </summary>
        /// <returns>False if values are out of bounds; True otherwise.</returns>
        public override bool CanSave() {
            // Bound check the font size
            int size = 0;
            // The size is typed text, not only a list pick, so it may be non-numeric or a value
            // missing from the list.
            bool success = int.TryParse(comboBoxFontSize.Text, out size);
            // Accepts 4 to 72 inclusive, the ends of the drop-down list. For example, "5" passes
            // even though it is not listed, while "80" or "abc" shows the error and blocks the
            // save.
            if (!success || size < 4 || size > 72) {
                string invalidSize = Localization.Widgets.OptionsFontSizeInvalid;
                ShowErrorForm(comboBoxFontSize, invalidSize);
                return false;
            }


            return true;
        }

        /// <summary>
        /// Only changes the picker's selection; the setting itself is written on the next
        /// SaveSettings.
        /// </summary>
        internal void SelectFont(string fontName) {
            comboBoxFonts.SelectFontByName(fontName);
        }
    }
}
