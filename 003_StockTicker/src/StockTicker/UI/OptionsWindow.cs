/*
 * Runs the options dialog, whose four tabs share one Settings object and ComponentManager. Each
 * tab is filled from Settings when the window is built and writes back on OK or Apply. Saving has
 * two phases: every tab must pass CanSave before any tab writes. Closing without OK reloads every
 * tab from Settings, which drops edits that were never applied. Setting-change notifications are
 * forwarded to every tab.
 */
namespace StockTicker.UI
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Threading;
    using System.Windows.Forms;

    using StockTicker.Components;
    using StockTicker.Controls;
    using StockTicker.Utility;

    using NLog;

    public class OptionsWindow : BaseForm
    {
        private static Logger logger = LogManager.GetCurrentClassLogger();

        private Settings settings;
        private ComponentManager componentManager;

        private GeneralOptionsControl generalOptions;
        private TickerOptionsControl tickerOptions;
        private QuoteRetrievalOptionsControl quoteOptions;
        private PortfolioViewOptionsControl portfolioViewOptions;

        /// <summary>
        /// Set after the first font selection in OnShown, so that selection happens only once.
        /// </summary>
        private bool tabsLoaded;
        /// <summary>
        /// OK sets this just before closing so OnFormClosing skips the revert. OnFormClosing then
        /// clears it, so any later close reverts again.
        /// </summary>
        private bool oKButtonActivated;

        private System.ComponentModel.IContainer components;
        private CustomButton CancelButton;
        private CustomButton OKButton;
        private CustomButton ApplyButton;
        private CustomTabControl customTabControl;

        public OptionsWindow(StockTicker.Utility.Settings settings, ComponentManager componentManager)
        {
            if (settings == null)
            {
                throw new ArgumentNullException("settings");
            }

            if (componentManager == null)
            {
                throw new ArgumentNullException("componentManager");
            }

            this.settings = settings;
            // Changes to Settings are passed on to every tab through settings_OnSettingChange.
            this.settings.SettingChanged += new Settings.SettingChangedHandler(settings_OnSettingChange);

            this.componentManager = componentManager;

            InitializeComponent();

            this.customTabControl.InitializeTabPanel();

            generalOptions = new GeneralOptionsControl();
            tickerOptions = new TickerOptionsControl();
            quoteOptions = new QuoteRetrievalOptionsControl();
            portfolioViewOptions = new PortfolioViewOptionsControl();

            // The tabs appear in this order: general, ticker, portfolio view, quote retrieval.
            // Loading and saving walk the control's Tabs list.
            this.customTabControl.AddTab(generalOptions, false);
            this.customTabControl.AddTab(tickerOptions, false);
            this.customTabControl.AddTab(portfolioViewOptions, false);
            this.customTabControl.AddTab(quoteOptions, false);

            this.customTabControl.ActiveTab = generalOptions;
            this.customTabControl.ActiveTabChanged += new EventHandler(customTabControl_OnActiveTabChanged);

            // Leaves 110 pixels for the buttons and frame. If the tab control keeps its designer
            // height of 317, the form becomes 427 high.
            this.Height = this.customTabControl.Height + 110;

            using (Graphics graphics = this.CreateGraphics())
            {
                float dpiX = graphics.DpiX, dpiY = graphics.DpiY;
                // Both axes must be above 100 DPI, so the standard 96 leaves the size unchanged.
                // At 120 DPI a height of 427 becomes 469, since the int cast truncates 469.7.
                if (dpiX > 100 && dpiY > 100)
                {
                    logger.Info("DPI is high enough for ratio adjustment; scaling by 1.1");
                    this.Width = (int)(this.Width * 1.1f);
                    this.Height = (int)(this.Height * 1.1f);
                }
            }

            // Runs last so every tab exists before it is filled from Settings.
            this.LoadSettings();
        }

        /// <summary>
        /// Hides the error popups of every tab except the new active one, so a popup tied to a
        /// hidden control does not linger.
        /// </summary>
        private void customTabControl_OnActiveTabChanged(object sender, EventArgs e)
        {
            foreach (OptionsWindowTab tab in this.customTabControl.Tabs)
            {
                if (tab != this.customTabControl.ActiveTab)
                {
                    tab.HideErrorForm();
                }
            }
        }

        private void settings_OnSettingChange(object sender, List<string> settingNames)
        {
            foreach (OptionsWindowTab tab in this.customTabControl.Tabs)
            {
                tab.SettingChanged(sender, settingNames);
            }
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            if (this.SaveSettings())
            {
                this.oKButtonActivated = true;
                this.Close();
            }
        }

        private void CancelButton_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void RevertSettings()
        {
            this.LoadSettings();
        }

        /// <summary>
        /// All tabs are validated before any tab writes, so one failing tab leaves Settings
        /// untouched. The failing tab is brought to the front, and false keeps OK from closing the
        /// window.
        /// </summary>
        private bool SaveSettings()
        {
            foreach (OptionsWindowTab tab in this.customTabControl.Tabs)
            {
                if (!tab.CanSave())
                {
                    this.customTabControl.ActiveTab = tab;
                    return false;
                }
            }

            foreach (OptionsWindowTab tab in this.customTabControl.Tabs)
            {
                tab.SaveSettings(this.settings, componentManager);
            }

            return true;
        }

        private void LoadSettings()
        {
            foreach (OptionsWindowTab tab in this.customTabControl.Tabs)
            {
                tab.LoadSettings(settings, componentManager);
            }
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // Any close other than OK, such as Cancel, Escape or the title-bar button, reloads the
            // tabs from Settings. Values already saved through Apply remain, because they are in
            // Settings.
            if (!this.oKButtonActivated)
            {
                this.RevertSettings();
            }
            this.oKButtonActivated = false;

            base.OnFormClosing(e);
        }

        protected override void OnShown(EventArgs e)
        {
            // Polls every 10 ms while pumping messages so the window still paints; SelectFont
            // below then runs against a filled font list.
            while (!CustomFontPicker.IsPopulated())
            {
                Thread.Sleep(10);
                Application.DoEvents();
            }

            if (!this.tabsLoaded)
            {
                this.tickerOptions.SelectFont(this.settings.Get<string>(TickerWindow.FontSetting));
                this.portfolioViewOptions.SelectFont(settings.Get<string>(PortfolioView.FontSetting));
                this.tabsLoaded = true;
            }

            base.OnShown(e);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// The field named CancelButton hides Form.CancelButton, so the form property is set
        /// through base, which makes Escape press this button.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(OptionsWindow));

            this.OKButton = new CustomButton();
            this.CancelButton = new CustomButton();
            this.ApplyButton = new CustomButton();
            this.customTabControl = new CustomTabControl();
            this.SuspendLayout();

            this.OKButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.OKButton.Location = new System.Drawing.Point(86, 330);
            this.OKButton.Name = "OKButton";
            this.OKButton.Size = new System.Drawing.Size(67, 23);
            this.OKButton.TabIndex = 1;
            this.OKButton.Text = "OK";
            this.OKButton.UseVisualStyleBackColor = true;
            this.OKButton.Click += new System.EventHandler(this.OKButton_Click);

            this.CancelButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.CancelButton.DialogResult = DialogResult.Cancel;
            this.CancelButton.Location = new System.Drawing.Point(159, 330);
            this.CancelButton.Name = "CancelButton";
            this.CancelButton.Size = new System.Drawing.Size(67, 23);
            this.CancelButton.TabIndex = 2;
            this.CancelButton.Text = "Cancel";
            this.CancelButton.UseVisualStyleBackColor = true;
            this.CancelButton.Click += new System.EventHandler(this.CancelButton_Click);

            this.ApplyButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.ApplyButton.DialogResult = DialogResult.Cancel;
            this.ApplyButton.Location = new System.Drawing.Point(232, 330);
            this.ApplyButton.Name = "ApplyButton";
            this.ApplyButton.Size = new System.Drawing.Size(67, 23);
            this.ApplyButton.TabIndex = 3;
            this.ApplyButton.Text = "Apply";
            this.ApplyButton.UseVisualStyleBackColor = true;
            this.ApplyButton.Click += new System.EventHandler(
                delegate(object sender, EventArgs e)
                    {
                        this.SaveSettings();
                    });

            this.customTabControl.ActiveTab = null;
            this.customTabControl.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.customTabControl.BackColor = System.Drawing.Color.Transparent;
            this.customTabControl.Font = new System.Drawing.Font("Segoe UI", 8.25F);
            this.customTabControl.Location = new System.Drawing.Point(6, 6);
            this.customTabControl.Name = "customTabControl";
            this.customTabControl.ShowDropDown = false;
            this.customTabControl.Size = new System.Drawing.Size(295, 317);
            this.customTabControl.TabIndex = 7;

            this.AutoScaleDimensions = new SizeF(96F, 96F);
            this.AutoScaleMode = AutoScaleMode.Dpi;
            base.CancelButton = this.CancelButton;
            this.ClientSize = new System.Drawing.Size(311, 359);
            this.Controls.Add(this.customTabControl);
            this.Controls.Add(this.ApplyButton);
            this.Controls.Add(this.CancelButton);
            this.Controls.Add(this.OKButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = (Icon)resources.GetObject("$this.Icon");
            this.MaximizeBox = false;
            this.Name = "OptionsWindow";
            this.SizeGripStyle = SizeGripStyle.Hide;
            this.Text = "Stock Ticker Options";
            this.ResumeLayout(false);
        }
    }
}
