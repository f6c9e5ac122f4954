/*
 * Shows and edits the portfolio view's settings: always-on-top, foreground, background and error
 * colors, font family and size, and which quote columns are displayed. LoadSettings copies stored
 * values into the controls, CanSave checks the font size text, and SaveSettings writes the control
 * values back. Colors travel as packed ARGB integers, and the column choice travels as one string
 * built from QuoteFormatter tokens. Each color panel's own BackColor holds the chosen color
 * between a click and the save, and one ColorDialog serves all three panels.
 */
namespace StockTicker.UI
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;
	using NLog;
	using StockTicker.Controls;

	/// <summary>
	/// This class is an options window tab for portfolio-related (portfolio view) settings.
	/// </summary>
	public class PortfolioViewOptionsControl : OptionsWindowTab
	{
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Shared by all three color panels; each click handler seeds it with that panel's current
		/// color before showing it.
		/// </summary>
		private System.Windows.Forms.ColorDialog colorChooser;
		private System.Windows.Forms.ComboBox fontSizeComboBox;
		private System.Windows.Forms.Label fontSizeLabel;
		private System.Windows.Forms.Label fontFamilyLabel;
		private StockTicker.Controls.CustomFontPicker fontFamilyPicker;
		private System.Windows.Forms.CheckBox alwaysOnTopCheckBox;
		/// <summary>
		/// Its BackColor is the working value for the background color and is what SaveSettings
		/// stores.
		/// </summary>
		private System.Windows.Forms.Panel backColorPanel;
		private System.Windows.Forms.Panel foreColorPanel;
		private System.Windows.Forms.Label foreColorLabel;
		private System.Windows.Forms.Label backColorLabel;
		private System.Windows.Forms.CheckBox noteCheckBox;
		private System.Windows.Forms.CheckBox symbolCheckBox;
		private System.Windows.Forms.CheckBox companyNameCheckBox;
		private System.Windows.Forms.CheckBox changeCheckBox;
		private System.Windows.Forms.CheckBox volumeCheckBox;
		private System.Windows.Forms.CheckBox pctChangeCheckBox;
		private System.Windows.Forms.CheckBox priceCheckBox;
		private System.Windows.Forms.Label displayColumnsLabel;
		private System.Windows.Forms.Panel errorColorPanel;
		private System.Windows.Forms.Label errorColorLabel;
		private System.Windows.Forms.Label showColumnsLabel;

		private static Logger logger = LogManager.GetCurrentClassLogger();

		/// <summary>
		/// Initializes a new instance of the <see cref="PortfolioViewOptionsControl"/> class.
		/// </summary>
		public PortfolioViewOptionsControl()
		{
			// Must run first, because the later lines and every other member use the controls it
			// creates.
			this.InitializeComponent();

			this.BackColor = Utility.GraphicsObjects.PanelBackgroundColor;
			this.Title = "Portfolio";
		}

		#region IOptionsWindowControl Members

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

			if (componentManager == null)
			{
				throw new ArgumentNullException("componentManager");
			}

			// pull the settings out...
			bool alwaysOnTop = settings.Get<bool>(PortfolioView.AlwaysOnTopSetting);
			// FromArgb(int) unpacks the same 32-bit ARGB value that ToArgb packs in SaveSettings,
			// so colors round-trip unchanged.
			Color foreColor = Color.FromArgb(settings.Get<int>(PortfolioView.ForegroundColorSetting));
			Color backColor = Color.FromArgb(settings.Get<int>(PortfolioView.BackgroundColorSetting));
			Color errorColor = Color.FromArgb(settings.Get<int>(PortfolioView.ErrorColorSetting));
			string fontName = settings.Get<string>(PortfolioView.FontSetting);
			int fontSize = settings.Get<int>(PortfolioView.FontSizeSetting);

			// get our own font instance...
			Font font = null;

			try
			{
				// The Font constructor throws ArgumentException for arguments it rejects; the
				// catch logs a warning and falls back to Arial at the stored size.
				font = new Font(fontName, fontSize);
			}
			catch (ArgumentException ex)
			{
				logger.WarnException(string.Format("Failed to set desired font: {0}:{1} is not a valid font.", fontName, fontSize), ex);

				font = new Font("Arial", fontSize);
			}

			// ...and splat 'em in the UI
			this.alwaysOnTopCheckBox.Checked = alwaysOnTop;
			this.foreColorPanel.BackColor = foreColor;
			this.backColorPanel.BackColor = backColor;
			this.errorColorPanel.BackColor = errorColor;
			// The combo's items are strings, so the size is turned into text to match an entry
			// such as "12".
			this.fontSizeComboBox.SelectedItem = string.Empty + fontSize;
			this.fontFamilyPicker.SelectedFont = font;

			string columns = settings.Get<string>(PortfolioView.ColumnsString);

			// A box is checked when its token appears anywhere in the stored string, so token
			// order doesn't matter when loading.
			this.priceCheckBox.Checked = columns.Contains(Utility.QuoteFormatter.Price);
			this.volumeCheckBox.Checked = columns.Contains(Utility.QuoteFormatter.Volume);
			this.changeCheckBox.Checked = columns.Contains(Utility.QuoteFormatter.AmountChange);
			this.pctChangeCheckBox.Checked = columns.Contains(Utility.QuoteFormatter.PercentChange);
			this.companyNameCheckBox.Checked = columns.Contains(Utility.QuoteFormatter.CompanyName);
			this.symbolCheckBox.Checked = columns.Contains(Utility.QuoteFormatter.Symbol);
			this.noteCheckBox.Checked = columns.Contains(Utility.QuoteFormatter.Note);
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

			// set the always on top setting
			settings.Set(PortfolioView.AlwaysOnTopSetting, this.alwaysOnTopCheckBox.Checked);

			// save out the colors.
			settings.Set(PortfolioView.ForegroundColorSetting, this.foreColorPanel.BackColor.ToArgb());
			settings.Set(PortfolioView.BackgroundColorSetting, this.backColorPanel.BackColor.ToArgb());

			// set the font values
			if (this.fontFamilyPicker.SelectedFont != null)
			{
				// With no font selected, the previously stored font name is left as it was.
				settings.Set(PortfolioView.FontSetting, this.fontFamilyPicker.SelectedFont.Name);
			}

			// int.Parse throws on text that isn't a whole number; CanSave rejects such text.
			settings.Set(PortfolioView.FontSizeSetting, int.Parse(this.fontSizeComboBox.Text));

			settings.Set(PortfolioView.ErrorColorSetting, this.errorColorPanel.BackColor.ToArgb());

			// save the columns
			string columns = string.Empty;

			// this is actually pretty nifty :)
			if (this.symbolCheckBox.Checked)
			{
				// Tokens are appended in the fixed order Symbol, CompanyName, Price, Volume,
				// PercentChange, AmountChange, Note, whatever the on-screen layout. For example,
				// with Symbol and Price checked the result is the Symbol token followed by the
				// Price token, and with nothing checked an empty string is saved.
				columns += Utility.QuoteFormatter.Symbol;
			}

			if (this.companyNameCheckBox.Checked)
			{
				columns += Utility.QuoteFormatter.CompanyName;
			}

			if (this.priceCheckBox.Checked)
			{
				columns += Utility.QuoteFormatter.Price;
			}

			if (this.volumeCheckBox.Checked)
			{
				columns += Utility.QuoteFormatter.Volume;
			}

			if (this.pctChangeCheckBox.Checked)
			{
				columns += Utility.QuoteFormatter.PercentChange;
			}

			if (this.changeCheckBox.Checked)
			{
				columns += Utility.QuoteFormatter.AmountChange;
			}

			if (this.noteCheckBox.Checked)
			{
				columns += Utility.QuoteFormatter.Note;
			}

			// make it so
			settings.Set(PortfolioView.ColumnsString, columns);
		}

		/// <summary>
		/// Called when the background color picker button is clicked.
		/// </summary>
		/// <param name="sender">Object that sent the event.</param>
		/// <param name="e">Event arguments.</param>
		private void BackgroundColorPicker_Click(object sender, System.EventArgs e)
		{
			// show the color chooser...
			this.colorChooser.Color = this.backColorPanel.BackColor;

			// Only OK replaces the panel color, so cancelling keeps the previous choice.
			if (this.colorChooser.ShowDialog() == DialogResult.OK)
			{
				this.backColorPanel.BackColor = this.colorChooser.Color;
			}
		}

		/// <summary>
		/// Called when the error color button is clicked.
		/// </summary>
		/// <param name="sender">Object that sent the event.</param>
		/// <param name="e">Event arguments.</param>
		private void ErrorColorButton_Click(object sender, System.EventArgs e)
		{
			// show the color chooser...
			this.colorChooser.Color = this.errorColorPanel.BackColor;

			// Same pattern as the background handler, but it reads and writes the error panel, so
			// a change here affects only ErrorColorSetting.
			if (this.colorChooser.ShowDialog() == DialogResult.OK)
			{
				this.errorColorPanel.BackColor = this.colorChooser.Color;
			}
		}

		/// <summary>
		/// Called from CanSave.
		/// </summary>
		/// <returns>True if the settings are fine to save.</returns>
		public override bool CanSave()
		{
			// verify the font
			int fontSize = 0;
			bool result = int.TryParse(this.fontSizeComboBox.Text, out fontSize);

			// The bounds are inclusive, so "4" and "72" pass while "3", "73" or "abc" fail. The
			// box takes typed text of up to three characters, so a size missing from the list,
			// such as 5, is also accepted.
			if (result == false || fontSize < 4 || fontSize > 72)
			{
				string errorMsg = "Font size must be between 4 and 72";

				// Points the error at the size box and returns false, so the caller gets a refusal
				// rather than an exception from int.Parse in SaveSettings.
				this.ShowErrorForm(this.fontSizeComboBox, errorMsg);
				return false;
			}

			return true;
		}

		#endregion

		/// <summary>
		/// Selects a specific font by name.
		/// </summary>
		/// <param name="fontName">Font name.</param>
		internal void SelectFont(string fontName)
		{
			// Selects by name in the picker's list, unlike LoadSettings, which assigns a Font
			// object.
			this.fontFamilyPicker.SelectFontByName(fontName);
		}

		/// <summary>
		/// Dispose this object's stuff.
		/// </summary>
		/// <param name="disposing">If true, we are disposing our resources.</param>
		protected override void Dispose(bool disposing)
		{
			// Contained components are released only on an explicit Dispose; the base class is
			// always called so it can release its own resources.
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
			this.colorChooser = new System.Windows.Forms.ColorDialog();
			this.fontSizeComboBox = new System.Windows.Forms.ComboBox();
			this.fontSizeLabel = new System.Windows.Forms.Label();
			this.fontFamilyLabel = new System.Windows.Forms.Label();
			this.fontFamilyPicker = new StockTicker.Controls.CustomFontPicker();
			this.alwaysOnTopCheckBox = new System.Windows.Forms.CheckBox();
			this.backColorPanel = new System.Windows.Forms.Panel();
			this.foreColorPanel = new System.Windows.Forms.Panel();
			this.foreColorLabel = new System.Windows.Forms.Label();
			this.backColorLabel = new System.Windows.Forms.Label();
			this.noteCheckBox = new System.Windows.Forms.CheckBox();
			this.symbolCheckBox = new System.Windows.Forms.CheckBox();
			this.companyNameCheckBox = new System.Windows.Forms.CheckBox();
			this.changeCheckBox = new System.Windows.Forms.CheckBox();
			this.volumeCheckBox = new System.Windows.Forms.CheckBox();
			this.pctChangeCheckBox = new System.Windows.Forms.CheckBox();
			this.priceCheckBox = new System.Windows.Forms.CheckBox();
			this.displayColumnsLabel = new System.Windows.Forms.Label();
			this.errorColorPanel = new System.Windows.Forms.Panel();
			this.errorColorLabel = new System.Windows.Forms.Label();
			this.showColumnsLabel = new System.Windows.Forms.Label();
			this.SuspendLayout();
			//
			// colorChooser
			//
			this.colorChooser.FullOpen = true;
			this.colorChooser.ShowHelp = true;

			//
			// fontSizeComboBox
			//
			this.fontSizeComboBox.FormattingEnabled = true;
			this.fontSizeComboBox.ItemHeight = 13;
			this.fontSizeComboBox.Items.AddRange(new object[]
			{
				"6",
				"7",
				"8",
				"9",
				"10",
				"12",
				"14",
				"16",
				"18",
				"20",
				"22",
				"24",
				"26",
				"28",
				"32",
				"34",
				"36",
				"38",
				"40",
				"44",
				"48",
				"52",
				"56",
				"62",
				"64",
				"68",
				"72"
			});
			this.fontSizeComboBox.Location = new System.Drawing.Point(229, 99);
			this.fontSizeComboBox.MaxLength = 3;
			this.fontSizeComboBox.Name = "fontSizeComboBox";
			this.fontSizeComboBox.Size = new System.Drawing.Size(45, 21);
			this.fontSizeComboBox.TabIndex = 32;
			//
			// fontSizeLabel
			//
			this.fontSizeLabel.AutoSize = true;
			this.fontSizeLabel.Location = new System.Drawing.Point(193, 103);
			this.fontSizeLabel.Name = "fontSizeLabel";
			this.fontSizeLabel.Size = new System.Drawing.Size(30, 13);
			this.fontSizeLabel.TabIndex = 31;
			this.fontSizeLabel.Text = "Size:";
			//
			// fontFamilyLabel
			//
			this.fontFamilyLabel.AutoSize = true;
			this.fontFamilyLabel.Location = new System.Drawing.Point(16, 103);
			this.fontFamilyLabel.Name = "fontFamilyLabel";
			this.fontFamilyLabel.Size = new System.Drawing.Size(31, 13);
			this.fontFamilyLabel.TabIndex = 30;
			this.fontFamilyLabel.Text = "Font:";
			//
			// fontFamilyPicker
			//
			this.fontFamilyPicker.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable;
			this.fontFamilyPicker.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.fontFamilyPicker.DropDownWidth = 200;
			this.fontFamilyPicker.FormattingEnabled = true;
			this.fontFamilyPicker.ItemHeight = 15;
			this.fontFamilyPicker.Location = new System.Drawing.Point(53, 99);
			this.fontFamilyPicker.Name = "fontFamilyPicker";
			this.fontFamilyPicker.SelectedFont = null;
			this.fontFamilyPicker.Size = new System.Drawing.Size(123, 21);
			this.fontFamilyPicker.TabIndex = 29;
			//
			// alwaysOnTopCheckBox
			//
			this.alwaysOnTopCheckBox.AutoSize = true;
			this.alwaysOnTopCheckBox.Location = new System.Drawing.Point(19, 10);
			this.alwaysOnTopCheckBox.Name = "alwaysOnTopCheckBox";
			this.alwaysOnTopCheckBox.Size = new System.Drawing.Size(175, 17);
			this.alwaysOnTopCheckBox.TabIndex = 34;
			this.alwaysOnTopCheckBox.Text = "Always &Display on Top of Others";
			this.alwaysOnTopCheckBox.UseVisualStyleBackColor = true;

			//
			// backColorPanel
			//
			this.backColorPanel.BackColor = System.Drawing.Color.DarkRed;
			this.backColorPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.backColorPanel.Location = new System.Drawing.Point(168, 59);
			this.backColorPanel.Name = "backColorPanel";
			this.backColorPanel.Size = new System.Drawing.Size(24, 24);
			this.backColorPanel.TabIndex = 36;
			this.backColorPanel.Click += new System.EventHandler(this.BackgroundColorPicker_Click);

			//
			// foreColorPanel
			//
			this.foreColorPanel.BackColor = System.Drawing.SystemColors.Desktop;
			this.foreColorPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.foreColorPanel.Location = new System.Drawing.Point(50, 59);
			this.foreColorPanel.Name = "foreColorPanel";
			this.foreColorPanel.Size = new System.Drawing.Size(24, 24);
			this.foreColorPanel.TabIndex = 35;
			this.foreColorPanel.Click += new System.EventHandler(delegate
			{
				// show the color chooser...
				this.colorChooser.Color = this.foreColorPanel.BackColor;

				if (this.colorChooser.ShowDialog() == DialogResult.OK)
				{
					this.foreColorPanel.BackColor = this.colorChooser.Color;
				}
			});

			//
			// foreColorLabel
			//
			this.foreColorLabel.AutoSize = true;
			this.foreColorLabel.Location = new System.Drawing.Point(97, 65);
			this.foreColorLabel.Name = "foreColorLabel";
			this.foreColorLabel.Size = new System.Drawing.Size(65, 13);
			this.foreColorLabel.TabIndex = 38;
			this.foreColorLabel.Text = "Foreground";
			//
			// backColorLabel
			//
			this.backColorLabel.AutoSize = true;
			this.backColorLabel.Location = new System.Drawing.Point(16, 65);
			this.backColorLabel.Name = "backColorLabel";
			this.backColorLabel.Size = new System.Drawing.Size(28, 13);
			this.backColorLabel.TabIndex = 37;
			this.backColorLabel.Text = "Color";
			//
			// noteCheckBox
			//
			this.noteCheckBox.AutoSize = true;
			this.noteCheckBox.Location = new System.Drawing.Point(99, 205);
			this.noteCheckBox.Name = "noteCheckBox";
			this.noteCheckBox.Size = new System.Drawing.Size(49, 17);
			this.noteCheckBox.TabIndex = 47;
			this.noteCheckBox.Text = "Note";
			this.noteCheckBox.UseVisualStyleBackColor = true;
			//
			// symbolCheckBox
			//
			this.symbolCheckBox.AutoSize = true;
			this.symbolCheckBox.Location = new System.Drawing.Point(19, 159);
			this.symbolCheckBox.Name = "symbolCheckBox";
			this.symbolCheckBox.Size = new System.Drawing.Size(60, 17);
			this.symbolCheckBox.TabIndex = 45;
			this.symbolCheckBox.Text = "Symbol";
			this.symbolCheckBox.UseVisualStyleBackColor = true;
			//
			// companyNameCheckBox
			//
			this.companyNameCheckBox.AutoSize = true;
			this.companyNameCheckBox.Location = new System.Drawing.Point(99, 159);
			this.companyNameCheckBox.Name = "companyNameCheckBox";
			this.companyNameCheckBox.Size = new System.Drawing.Size(101, 17);
			this.companyNameCheckBox.TabIndex = 44;
			this.companyNameCheckBox.Text = "Company Name";
			this.companyNameCheckBox.UseVisualStyleBackColor = true;
			//
			// changeCheckBox
			//
			this.changeCheckBox.AutoSize = true;
			this.changeCheckBox.Location = new System.Drawing.Point(217, 181);
			this.changeCheckBox.Name = "changeCheckBox";
			this.changeCheckBox.Size = new System.Drawing.Size(72, 17);
			this.changeCheckBox.TabIndex = 43;
			this.changeCheckBox.Text = "$ Change";
			this.changeCheckBox.UseVisualStyleBackColor = true;
			//
			// volumeCheckBox
			//
			this.volumeCheckBox.AutoSize = true;
			this.volumeCheckBox.Location = new System.Drawing.Point(99, 182);
			this.volumeCheckBox.Name = "volumeCheckBox";
			this.volumeCheckBox.Size = new System.Drawing.Size(61, 17);
			this.volumeCheckBox.TabIndex = 42;
			this.volumeCheckBox.Text = "Volume";
			this.volumeCheckBox.UseVisualStyleBackColor = true;
			//
			// pctChangeCheckBox
			//
			this.pctChangeCheckBox.AutoSize = true;
			this.pctChangeCheckBox.Location = new System.Drawing.Point(217, 159);
			this.pctChangeCheckBox.Name = "pctChangeCheckBox";
			this.pctChangeCheckBox.Size = new System.Drawing.Size(74, 17);
			this.pctChangeCheckBox.TabIndex = 41;
			this.pctChangeCheckBox.Text = "% Change";
			this.pctChangeCheckBox.UseVisualStyleBackColor = true;
			//
			// priceCheckBox
			//
			this.priceCheckBox.AutoSize = true;
			this.priceCheckBox.Location = new System.Drawing.Point(19, 182);
			this.priceCheckBox.Name = "priceCheckBox";
			this.priceCheckBox.Size = new System.Drawing.Size(50, 17);
			this.priceCheckBox.TabIndex = 40;
			this.priceCheckBox.Text = "Price";
			this.priceCheckBox.UseVisualStyleBackColor = true;
			//
			// displayColumnsLabel
			//
			this.displayColumnsLabel.AutoSize = true;
			this.displayColumnsLabel.Location = new System.Drawing.Point(16, 137);
			this.displayColumnsLabel.Name = "displayColumnsLabel";
			this.displayColumnsLabel.Size = new System.Drawing.Size(111, 13);
			this.displayColumnsLabel.TabIndex = 39;
			this.displayColumnsLabel.Text = "Displayed Columns:";

			//
			// errorColorPanel
			//
			this.errorColorPanel.BackColor = System.Drawing.SystemColors.Desktop;
			this.errorColorPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.errorColorPanel.Location = new System.Drawing.Point(256, 59);
			this.errorColorPanel.Name = "errorColorPanel";
			this.errorColorPanel.Size = new System.Drawing.Size(24, 24);
			this.errorColorPanel.TabIndex = 48;
			this.errorColorPanel.Click += new System.EventHandler(this.ErrorColorButton_Click);
			//
			// errorColorLabel
			//
			this.errorColorLabel.AutoSize = true;
			this.errorColorLabel.Location = new System.Drawing.Point(222, 65);
			this.errorColorLabel.Name = "errorColorLabel";
			this.errorColorLabel.Size = new System.Drawing.Size(29, 13);
			this.errorColorLabel.TabIndex = 49;
			this.errorColorLabel.Text = "Error";
			//
			// showColumnsLabel
			//
			this.showColumnsLabel.AutoSize = true;
			this.showColumnsLabel.Location = new System.Drawing.Point(16, 39);
			this.showColumnsLabel.Name = "showColumnsLabel";
			this.showColumnsLabel.Size = new System.Drawing.Size(39, 13);
			this.showColumnsLabel.TabIndex = 50;
			this.showColumnsLabel.Text = "Show:";
			//
			// PortfolioViewOptionsControl
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.showColumnsLabel);
			this.Controls.Add(this.errorColorPanel);
			this.Controls.Add(this.errorColorLabel);
			this.Controls.Add(this.noteCheckBox);
			this.Controls.Add(this.symbolCheckBox);
			this.Controls.Add(this.companyNameCheckBox);
			this.Controls.Add(this.changeCheckBox);
			this.Controls.Add(this.volumeCheckBox);
			this.Controls.Add(this.pctChangeCheckBox);
			this.Controls.Add(this.priceCheckBox);
			this.Controls.Add(this.displayColumnsLabel);
			this.Controls.Add(this.backColorPanel);
			this.Controls.Add(this.foreColorPanel);
			this.Controls.Add(this.foreColorLabel);
			this.Controls.Add(this.backColorLabel);
			this.Controls.Add(this.alwaysOnTopCheckBox);
			this.Controls.Add(this.fontSizeComboBox);
			this.Controls.Add(this.fontSizeLabel);
			this.Controls.Add(this.fontFamilyLabel);
			this.Controls.Add(this.fontFamilyPicker);
			this.Name = "PortfolioViewOptionsControl";
			this.Size = new System.Drawing.Size(301, 228);
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}
