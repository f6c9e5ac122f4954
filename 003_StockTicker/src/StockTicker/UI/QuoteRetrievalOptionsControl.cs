namespace StockTicker.UI
{
	using System;
	using System.Windows.Forms;
	using StockTicker.Components.QuoteRetriever;

	/// <summary>
	/// Options control for setting quote retrieval (automatic refresh) settings.
	/// </summary>
	public class QuoteRetrievalOptionsControl : OptionsWindowTab
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.ComboBox refreshPeriodComboBox;
		private System.Windows.Forms.TextBox refreshEverytextBox;
		private System.Windows.Forms.Label refreshLabel;
		private System.Windows.Forms.RadioButton yahooRadioButton;
		private System.Windows.Forms.RadioButton msnRadioButton;
		private System.Windows.Forms.Label sourceLabel;

		/// <summary>
		/// Initializes a new instance of the <see cref="QuoteRetrievalOptionsControl"/> class.
		/// </summary>
		public QuoteRetrievalOptionsControl()
		{
			this.InitializeComponent();

			this.BackColor = Utility.GraphicsObjects.PanelBackgroundColor;
			this.Title = "Quote Retrieval";
		}

		#region IOptionsWindowTab Members

		/// <summary>
		/// Load our settings into our own local vars.
		/// </summary>
		/// <param name="settings">Settings object.</param>
		/// <param name="componentManager">Component manager object.</param>
		public override void LoadSettings(Utility.Settings settings, Components.ComponentManager componentManager)
		{
			if (settings == null)
			{
				throw new ArgumentNullException("settings");
			}

			// The number and its unit are stored apart; the unit is kept as an index into the
			// period list.
			this.refreshEverytextBox.Text = string.Empty + settings.Get<int>(Components.QuoteRetriever.QuoteRetriever.RefreshEveryNumberSetting);
			// The index relies on the item order Seconds, Minutes, Hours, Days, that of
			// QuoteRetriever.Periods, so 1 means Minutes. Reordering those items changes the meaning
			// of stored values, and an index outside 0 to 3 throws.
			this.refreshPeriodComboBox.SelectedIndex = settings.Get<int>(Components.QuoteRetriever.QuoteRetriever.RefreshEveryPeriodSetting);

			// A stored value matching neither source leaves the designer default, Yahoo, checked.
			QuoteRetriever.QuoteSource quoteSource = (QuoteRetriever.QuoteSource)settings.Get<int>(Components.QuoteRetriever.QuoteRetriever.QuoteSourceSetting);
			if (quoteSource == QuoteRetriever.QuoteSource.Yahoo)
			{
				this.yahooRadioButton.Checked = true;
			}
			else if (quoteSource == QuoteRetriever.QuoteSource.Msn)
			{
				this.msnRadioButton.Checked = true;
			}
		}

		/// <summary>
		/// Save the settings from our UI to the settings manager.
		/// </summary>
		/// <param name="settings">Settings object.</param>
		/// <param name="componentManager">Component manager object.</param>
		public override void SaveSettings(Utility.Settings settings, Components.ComponentManager componentManager)
		{
			if (settings == null)
			{
				throw new ArgumentNullException("settings");
			}

			// handle the refresh settings and splat 'em to settings objects
			settings.Set(Components.QuoteRetriever.QuoteRetriever.RefreshEveryNumberSetting, int.Parse(this.refreshEverytextBox.Text));
			settings.Set(Components.QuoteRetriever.QuoteRetriever.RefreshEveryPeriodSetting, this.refreshPeriodComboBox.SelectedIndex);

			// handle the source settings
			QuoteRetriever.QuoteSource quoteSource = QuoteRetriever.QuoteSource.Yahoo;

			if (this.msnRadioButton.Checked)
			{
				quoteSource = QuoteRetriever.QuoteSource.Msn;
			}
			else if (this.yahooRadioButton.Checked)
			{
				quoteSource = QuoteRetriever.QuoteSource.Yahoo;
			}

			// The source is saved as its enum integer, matching the cast used in LoadSettings.
			settings.Set(Components.QuoteRetriever.QuoteRetriever.QuoteSourceSetting, (int)quoteSource);
		}

		/// <summary>
		/// Called when the quote source setting changes.
		/// </summary>
		/// <param name="sender">Object that sent the event.</param>
		/// <param name="changedSettings">List of changed settings.</param>
		public override void SettingChanged(object sender, System.Collections.Generic.List<string> changedSettings)
		{
			// This keeps the radio buttons in step when the quote source is changed elsewhere. The
			// sender must be the Settings instance, because it is cast directly.
			if (changedSettings.Contains(QuoteRetriever.QuoteSourceSetting))
			{
				Utility.Settings settings = (Utility.Settings)sender;
				QuoteRetriever.QuoteSource quoteSource = (QuoteRetriever.QuoteSource)settings.Get<int>(QuoteRetriever.QuoteSourceSetting);
				if (quoteSource == QuoteRetriever.QuoteSource.Msn)
				{
					this.msnRadioButton.Checked = true;
				}
				else if (quoteSource == QuoteRetriever.QuoteSource.Yahoo)
				{
					this.yahooRadioButton.Checked = true;
				}
			}
		}

		/// <summary>
		/// Called from CanSave.
		/// </summary>
		/// <returns>True if the settings are fine to save.</returns>
		public override bool CanSave()
		{
			int interval = 0;
			// The interval is only a count; its real length depends on the unit chosen in the
			// period box.
			bool success = int.TryParse(this.refreshEverytextBox.Text, out interval);

			if (success == false || interval < QuoteRetriever.MinRefreshInterval || interval > QuoteRetriever.MaxRefreshInterval)
			{
				string errorMsg = "Refresh interval must be between " + QuoteRetriever.MinRefreshInterval + " and " + QuoteRetriever.MaxRefreshInterval + " units";

				this.ShowErrorForm(this.refreshEverytextBox, errorMsg);
				return false;
			}

			return true;
		}

		#endregion

		/// <summary>
		/// Dispose this object's stuff.
		/// </summary>
		/// <param name="disposing">If true, we should dispose of our resources.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}

			base.Dispose(disposing);
		}

		/// <summary>
		/// Initializes our component objects.
		/// </summary>
		private void InitializeComponent()
		{
			this.refreshPeriodComboBox = new System.Windows.Forms.ComboBox();
			this.refreshEverytextBox = new System.Windows.Forms.TextBox();
			this.refreshLabel = new System.Windows.Forms.Label();
			this.yahooRadioButton = new System.Windows.Forms.RadioButton();
			this.msnRadioButton = new System.Windows.Forms.RadioButton();
			this.sourceLabel = new System.Windows.Forms.Label();
			this.SuspendLayout();

			//
			// refreshPeriodComboBox
			//
			this.refreshPeriodComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.refreshPeriodComboBox.FormattingEnabled = true;
			this.refreshPeriodComboBox.Items.AddRange(new object[]
			{
				"Seconds",
				"Minutes",
				"Hours",
				"Days"
			});
			this.refreshPeriodComboBox.Location = new System.Drawing.Point(169, 8);
			this.refreshPeriodComboBox.Name = "refreshPeriodComboBox";
			this.refreshPeriodComboBox.Size = new System.Drawing.Size(69, 21);
			this.refreshPeriodComboBox.TabIndex = 5;

			//
			// refreshEverytextBox
			//
			this.refreshEverytextBox.Location = new System.Drawing.Point(129, 8);
			this.refreshEverytextBox.MaxLength = 3;
			this.refreshEverytextBox.Name = "refreshEverytextBox";
			this.refreshEverytextBox.Size = new System.Drawing.Size(28, 20);
			this.refreshEverytextBox.TabIndex = 4;
			this.refreshEverytextBox.Text = "30";

			//
			// refreshLabel
			//
			this.refreshLabel.AutoSize = true;
			this.refreshLabel.Location = new System.Drawing.Point(21, 12);
			this.refreshLabel.Name = "refreshLabel";
			this.refreshLabel.Size = new System.Drawing.Size(104, 13);
			this.refreshLabel.TabIndex = 3;
			this.refreshLabel.Text = "&Refresh Quotes Every:";

			//
			// yahooRadioButton
			//
			this.yahooRadioButton.AutoSize = true;
			this.yahooRadioButton.Checked = true;
			this.yahooRadioButton.Location = new System.Drawing.Point(128, 44);
			this.yahooRadioButton.Name = "yahooRadioButton";
			this.yahooRadioButton.Size = new System.Drawing.Size(100, 17);
			this.yahooRadioButton.TabIndex = 6;
			this.yahooRadioButton.TabStop = true;
			this.yahooRadioButton.Text = "Yahoo! Finance";
			this.yahooRadioButton.UseVisualStyleBackColor = true;

			//
			// msnRadioButton
			//
			this.msnRadioButton.AutoSize = true;
			this.msnRadioButton.Location = new System.Drawing.Point(128, 67);
			this.msnRadioButton.Name = "msnRadioButton";
			this.msnRadioButton.Size = new System.Drawing.Size(84, 17);
			this.msnRadioButton.TabIndex = 7;
			this.msnRadioButton.TabStop = true;
			this.msnRadioButton.Text = "MSN Money";
			this.msnRadioButton.UseVisualStyleBackColor = true;

			//
			// sourceLabel
			//
			this.sourceLabel.AutoSize = true;
			this.sourceLabel.Location = new System.Drawing.Point(21, 58);
			this.sourceLabel.Name = "sourceLabel";
			this.sourceLabel.Size = new System.Drawing.Size(76, 13);
			this.sourceLabel.TabIndex = 8;
			this.sourceLabel.Text = "Quotes Source:";
			//
			// QuoteRetrievalOptionsControl
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.sourceLabel);
			this.Controls.Add(this.msnRadioButton);
			this.Controls.Add(this.yahooRadioButton);
			this.Controls.Add(this.refreshPeriodComboBox);
			this.Controls.Add(this.refreshEverytextBox);
			this.Controls.Add(this.refreshLabel);
			this.Name = "QuoteRetrievalOptionsControl";
			this.Size = new System.Drawing.Size(243, 140);
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}
