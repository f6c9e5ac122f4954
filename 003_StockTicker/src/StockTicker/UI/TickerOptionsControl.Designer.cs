namespace StockTicker.UI {
    public partial class TickerOptionsControl : OptionsWindowTab {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.CheckBox checkBoxAlwaysOnTop;
        private System.Windows.Forms.Label labelScrollSpeed;
        private System.Windows.Forms.Label labelSpeedSlow;
        private System.Windows.Forms.Label labelSpeedFast;
        private System.Windows.Forms.ColorDialog colorDialog;
        private System.Windows.Forms.Label labelOpacity;
        private System.Windows.Forms.Label labelOpacityLow;
        private System.Windows.Forms.Label labelOpacityHigh;
        private Controls.CustomSliderControl sliderOpacity;
        private Controls.CustomSliderControl sliderScrollSpeed;
        private System.Windows.Forms.Label labelQuoteContent;
        private System.Windows.Forms.CheckBox checkBoxPrice;
        private System.Windows.Forms.CheckBox checkBoxChangePercentage;
        private System.Windows.Forms.CheckBox checkBoxChangeAmount;
        private System.Windows.Forms.CheckBox checkBoxVolume;
        private Controls.CustomFontPicker comboBoxFonts;
        private System.Windows.Forms.Label labelFont;
        private System.Windows.Forms.Label labelSize;
        private System.Windows.Forms.ComboBox comboBoxFontSize;
        private System.Windows.Forms.CheckBox checkBoxCompanyName;
        private System.Windows.Forms.CheckBox checkBoxSymbol;
        private System.Windows.Forms.CheckBox checkBoxAntialias;
        private System.Windows.Forms.CheckBox checkBoxDirection;
        private System.Windows.Forms.CheckBox checkBoxNote;
        private System.Windows.Forms.Label labelColors;
        private System.Windows.Forms.Panel panelForeground;
        private System.Windows.Forms.Panel panelBackground;
        private System.Windows.Forms.Panel panelError;
        private System.Windows.Forms.Label labelError;
        private System.Windows.Forms.Label labelForegroundText;
        private System.Windows.Forms.Label labelBackgroundText;

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.checkBoxAlwaysOnTop = new System.Windows.Forms.CheckBox();
            this.labelScrollSpeed = new System.Windows.Forms.Label();
            this.labelSpeedSlow = new System.Windows.Forms.Label();
            this.labelSpeedFast = new System.Windows.Forms.Label();
            this.colorDialog = new System.Windows.Forms.ColorDialog();
            this.labelOpacity = new System.Windows.Forms.Label();
            this.labelOpacityLow = new System.Windows.Forms.Label();
            this.labelOpacityHigh = new System.Windows.Forms.Label();
            this.sliderOpacity = new StockTicker.Controls.CustomSliderControl();
            this.sliderScrollSpeed = new StockTicker.Controls.CustomSliderControl();
            this.labelQuoteContent = new System.Windows.Forms.Label();
            this.checkBoxPrice = new System.Windows.Forms.CheckBox();
            this.checkBoxChangePercentage = new System.Windows.Forms.CheckBox();
            this.checkBoxChangeAmount = new System.Windows.Forms.CheckBox();
            this.checkBoxVolume = new System.Windows.Forms.CheckBox();
            this.comboBoxFonts = new StockTicker.Controls.CustomFontPicker();
            this.labelFont = new System.Windows.Forms.Label();
            this.labelSize = new System.Windows.Forms.Label();
            this.comboBoxFontSize = new System.Windows.Forms.ComboBox();
            this.checkBoxCompanyName = new System.Windows.Forms.CheckBox();
            this.checkBoxSymbol = new System.Windows.Forms.CheckBox();
            this.checkBoxAntialias = new System.Windows.Forms.CheckBox();
            this.checkBoxDirection = new System.Windows.Forms.CheckBox();
            this.checkBoxNote = new System.Windows.Forms.CheckBox();
            this.labelColors = new System.Windows.Forms.Label();
            this.panelError = new System.Windows.Forms.Panel();
            this.labelError = new System.Windows.Forms.Label();
            this.panelBackground = new System.Windows.Forms.Panel();
            this.panelForeground = new System.Windows.Forms.Panel();
            this.labelForegroundText = new System.Windows.Forms.Label();
            this.labelBackgroundText = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // checkBoxAlwaysOnTop
            // 
            this.checkBoxAlwaysOnTop.AutoSize = true;
            this.checkBoxAlwaysOnTop.Location = new System.Drawing.Point(19, 10);
            this.checkBoxAlwaysOnTop.Name = "checkBoxAlwaysOnTop";
            this.checkBoxAlwaysOnTop.Size = new System.Drawing.Size(141, 17);
            this.checkBoxAlwaysOnTop.TabIndex = 0;
            this.checkBoxAlwaysOnTop.Text = "Ticker always on top";
            this.checkBoxAlwaysOnTop.UseVisualStyleBackColor = true;
            // 
            // labelScrollSpeed
            // 
            this.labelScrollSpeed.AutoSize = true;
            this.labelScrollSpeed.Location = new System.Drawing.Point(16, 271);
            this.labelScrollSpeed.Name = "labelScrollSpeed";
            this.labelScrollSpeed.Size = new System.Drawing.Size(67, 13);
            this.labelScrollSpeed.TabIndex = 2;
            this.labelScrollSpeed.Text = "Scroll Speed:";
            // 
            // labelSpeedSlow
            // 
            this.labelSpeedSlow.AutoSize = true;
            this.labelSpeedSlow.Location = new System.Drawing.Point(98, 271);
            this.labelSpeedSlow.Name = "labelSpeedSlow";
            this.labelSpeedSlow.Size = new System.Drawing.Size(30, 13);
            this.labelSpeedSlow.TabIndex = 3;
            this.labelSpeedSlow.Text = "Slow";
            // 
            // labelSpeedFast
            // 
            this.labelSpeedFast.AutoSize = true;
            this.labelSpeedFast.Location = new System.Drawing.Point(230, 271);
            this.labelSpeedFast.Name = "labelSpeedFast";
            this.labelSpeedFast.Size = new System.Drawing.Size(27, 13);
            this.labelSpeedFast.TabIndex = 4;
            this.labelSpeedFast.Text = "Fast";
            // 
            // colorDialog
            // 
            this.colorDialog.FullOpen = true;
            this.colorDialog.ShowHelp = true;
            // 
            // labelOpacity
            // 
            this.labelOpacity.AutoSize = true;
            this.labelOpacity.Location = new System.Drawing.Point(16, 299);
            this.labelOpacity.Name = "labelOpacity";
            this.labelOpacity.Size = new System.Drawing.Size(72, 13);
            this.labelOpacity.TabIndex = 10;
            this.labelOpacity.Text = "Background:";
            // 
            // labelOpacityLow
            // 
            this.labelOpacityLow.AutoSize = true;
            this.labelOpacityLow.Location = new System.Drawing.Point(230, 299);
            this.labelOpacityLow.Name = "labelOpacityLow";
            this.labelOpacityLow.Size = new System.Drawing.Size(33, 13);
            this.labelOpacityLow.TabIndex = 11;
            this.labelOpacityLow.Text = "Clear";
            // 
            // labelOpacityHigh
            // 
            this.labelOpacityHigh.AutoSize = true;
            this.labelOpacityHigh.Location = new System.Drawing.Point(98, 299);
            this.labelOpacityHigh.Name = "labelOpacityHigh";
            this.labelOpacityHigh.Size = new System.Drawing.Size(23, 13);
            this.labelOpacityHigh.TabIndex = 12;
            this.labelOpacityHigh.Text = "Tint";
            // 
            // sliderOpacity
            // 
            this.sliderOpacity.Location = new System.Drawing.Point(132, 293);
            this.sliderOpacity.Max = 100;
            this.sliderOpacity.Min = 10;
            this.sliderOpacity.Name = "sliderOpacity";
            this.sliderOpacity.Size = new System.Drawing.Size(95, 24);
            this.sliderOpacity.Step = 10;
            this.sliderOpacity.TabIndex = 2;
            this.sliderOpacity.Value = 20;
            // 
            // sliderScrollSpeed
            // 
            this.sliderScrollSpeed.Location = new System.Drawing.Point(132, 265);
            this.sliderScrollSpeed.Max = 20;
            this.sliderScrollSpeed.Min = 1;
            this.sliderScrollSpeed.Name = "sliderScrollSpeed";
            this.sliderScrollSpeed.Size = new System.Drawing.Size(95, 24);
            this.sliderScrollSpeed.Step = 2;
            this.sliderScrollSpeed.TabIndex = 1;
            this.sliderScrollSpeed.Value = 1;
            // 
            // labelQuoteContent
            // 
            this.labelQuoteContent.AutoSize = true;
            this.labelQuoteContent.Location = new System.Drawing.Point(16, 161);
            this.labelQuoteContent.Name = "labelQuoteContent";
            this.labelQuoteContent.Size = new System.Drawing.Size(111, 13);
            this.labelQuoteContent.TabIndex = 13;
            this.labelQuoteContent.Text = "Stock Quote Content:";
            // 
            // checkBoxPrice
            // 
            this.checkBoxPrice.AutoSize = true;
            this.checkBoxPrice.Location = new System.Drawing.Point(19, 206);
            this.checkBoxPrice.Name = "checkBoxPrice";
            this.checkBoxPrice.Size = new System.Drawing.Size(50, 17);
            this.checkBoxPrice.TabIndex = 14;
            this.checkBoxPrice.Text = "Price";
            this.checkBoxPrice.UseVisualStyleBackColor = true;
            // 
            // checkBoxChangePercentage
            // 
            this.checkBoxChangePercentage.AutoSize = true;
            this.checkBoxChangePercentage.Location = new System.Drawing.Point(217, 183);
            this.checkBoxChangePercentage.Name = "checkBoxChangePercentage";
            this.checkBoxChangePercentage.Size = new System.Drawing.Size(74, 17);
            this.checkBoxChangePercentage.TabIndex = 15;
            this.checkBoxChangePercentage.Text = "% Change";
            this.checkBoxChangePercentage.UseVisualStyleBackColor = true;
            // 
            // checkBoxChangeAmount
            // 
            this.checkBoxChangeAmount.AutoSize = true;
            this.checkBoxChangeAmount.Location = new System.Drawing.Point(99, 206);
            this.checkBoxChangeAmount.Name = "checkBoxChangeAmount";
            this.checkBoxChangeAmount.Size = new System.Drawing.Size(61, 17);
            this.checkBoxChangeAmount.TabIndex = 16;
            this.checkBoxChangeAmount.Text = "Change";
            this.checkBoxChangeAmount.UseVisualStyleBackColor = true;
            // 
            // checkBoxVolume
            // 
            this.checkBoxVolume.AutoSize = true;
            this.checkBoxVolume.Location = new System.Drawing.Point(217, 205);
            this.checkBoxVolume.Name = "checkBoxVolume";
            this.checkBoxVolume.Size = new System.Drawing.Size(72, 17);
            this.checkBoxVolume.TabIndex = 17;
            this.checkBoxVolume.Text = "Volume";
            this.checkBoxVolume.UseVisualStyleBackColor = true;
            // 
            // comboBoxFonts
            // 
            this.comboBoxFonts.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable;
            this.comboBoxFonts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxFonts.DropDownWidth = 200;
            this.comboBoxFonts.FormattingEnabled = true;
            this.comboBoxFonts.ItemHeight = 15;
            this.comboBoxFonts.Location = new System.Drawing.Point(53, 99);
            this.comboBoxFonts.Name = "comboBoxFonts";
            this.comboBoxFonts.SelectedFont = null;
            this.comboBoxFonts.Size = new System.Drawing.Size(123, 21);
            this.comboBoxFonts.TabIndex = 18;
            // 
            // labelFont
            // 
            this.labelFont.AutoSize = true;
            this.labelFont.Location = new System.Drawing.Point(16, 103);
            this.labelFont.Name = "labelFont";
            this.labelFont.Size = new System.Drawing.Size(31, 13);
            this.labelFont.TabIndex = 19;
            this.labelFont.Text = "Font:";
            // 
            // labelSize
            // 
            this.labelSize.AutoSize = true;
            this.labelSize.Location = new System.Drawing.Point(193, 103);
            this.labelSize.Name = "labelSize";
            this.labelSize.Size = new System.Drawing.Size(30, 13);
            this.labelSize.TabIndex = 20;
            this.labelSize.Text = "Size:";
            // 
            // comboBoxFontSize
            // 
            this.comboBoxFontSize.FormattingEnabled = true;
            this.comboBoxFontSize.ItemHeight = 13;
            this.comboBoxFontSize.Items.AddRange(new object[] {
            "4",
            "6",
            "8",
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
            "30",
            "32",
            "34",
            "36",
            "40",
            "44",
            "48",
            "52",
            "56",
            "60",
            "64",
            "68",
            "70",
            "72"});
            this.comboBoxFontSize.Location = new System.Drawing.Point(229, 99);
            this.comboBoxFontSize.MaxLength = 3;
            this.comboBoxFontSize.Name = "comboBoxFontSize";
            this.comboBoxFontSize.Size = new System.Drawing.Size(45, 21);
            this.comboBoxFontSize.TabIndex = 21;
            // 
            // checkBoxCompanyName
            // 
            this.checkBoxCompanyName.AutoSize = true;
            this.checkBoxCompanyName.Location = new System.Drawing.Point(99, 183);
            this.checkBoxCompanyName.Name = "checkBoxCompanyName";
            this.checkBoxCompanyName.Size = new System.Drawing.Size(101, 17);
            this.checkBoxCompanyName.TabIndex = 22;
            this.checkBoxCompanyName.Text = "Company name";
            this.checkBoxCompanyName.UseVisualStyleBackColor = true;
            // 
            // checkBoxSymbol
            // 
            this.checkBoxSymbol.AutoSize = true;
            this.checkBoxSymbol.Location = new System.Drawing.Point(19, 183);
            this.checkBoxSymbol.Name = "checkBoxSymbol";
            this.checkBoxSymbol.Size = new System.Drawing.Size(60, 17);
            this.checkBoxSymbol.TabIndex = 23;
            this.checkBoxSymbol.Text = "Symbol";
            this.checkBoxSymbol.UseVisualStyleBackColor = true;
            // 
            // checkBoxAntialias
            // 
            this.checkBoxAntialias.AutoSize = true;
            this.checkBoxAntialias.Location = new System.Drawing.Point(19, 131);
            this.checkBoxAntialias.Name = "checkBoxAntialias";
            this.checkBoxAntialias.Size = new System.Drawing.Size(128, 17);
            this.checkBoxAntialias.TabIndex = 24;
            this.checkBoxAntialias.Text = "Use font anti-aliasing";
            this.checkBoxAntialias.UseVisualStyleBackColor = true;
            // 
            // checkBoxDirection
            // 
            this.checkBoxDirection.AutoSize = true;
            this.checkBoxDirection.Location = new System.Drawing.Point(59, 229);
            this.checkBoxDirection.Name = "checkBoxDirection";
            this.checkBoxDirection.Size = new System.Drawing.Size(68, 17);
            this.checkBoxDirection.TabIndex = 25;
            this.checkBoxDirection.Text = "Direction";
            this.checkBoxDirection.UseVisualStyleBackColor = true;
            // 
            // checkBoxNote
            // 
            this.checkBoxNote.AutoSize = true;
            this.checkBoxNote.Location = new System.Drawing.Point(169, 229);
            this.checkBoxNote.Name = "checkBoxNote";
            this.checkBoxNote.Size = new System.Drawing.Size(49, 17);
            this.checkBoxNote.TabIndex = 26;
            this.checkBoxNote.Text = "Note";
            this.checkBoxNote.UseVisualStyleBackColor = true;
            // 
            // labelColors
            // 
            this.labelColors.AutoSize = true;
            this.labelColors.Location = new System.Drawing.Point(16, 39);
            this.labelColors.Name = "labelColors";
            this.labelColors.Size = new System.Drawing.Size(39, 13);
            this.labelColors.TabIndex = 57;
            this.labelColors.Text = "Colors";
            // 
            // panelError
            // 
            this.panelError.BackColor = System.Drawing.SystemColors.Desktop;
            this.panelError.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelError.Location = new System.Drawing.Point(256, 59);
            this.panelError.Name = "panelError";
            this.panelError.Size = new System.Drawing.Size(24, 24);
            this.panelError.TabIndex = 55;
            this.panelError.Click += new System.EventHandler(this.PanelErrorClick);
            // 
            // labelError
            // 
            this.labelError.AutoSize = true;
            this.labelError.Location = new System.Drawing.Point(222, 65);
            this.labelError.Name = "labelError";
            this.labelError.Size = new System.Drawing.Size(29, 13);
            this.labelError.TabIndex = 56;
            this.labelError.Text = "Error:";
            // 
            // panelBackground
            // 
            this.panelBackground.BackColor = System.Drawing.Color.DarkRed;
            this.panelBackground.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelBackground.Location = new System.Drawing.Point(168, 59);
            this.panelBackground.Name = "panelBackground";
            this.panelBackground.Size = new System.Drawing.Size(24, 24);
            this.panelBackground.TabIndex = 52;
            this.panelBackground.Click += new System.EventHandler(this.PanelBackgroundClick);
            // 
            // panelForeground
            // 
            this.panelForeground.BackColor = System.Drawing.SystemColors.Desktop;
            this.panelForeground.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelForeground.Location = new System.Drawing.Point(50, 59);
            this.panelForeground.Name = "panelForeground";
            this.panelForeground.Size = new System.Drawing.Size(24, 24);
            this.panelForeground.TabIndex = 51;
            this.panelForeground.Click += new System.EventHandler((s,e) => {
                colorDialog.Color = panelForeground.BackColor;
                if (colorDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK) { panelForeground.BackColor = colorDialog.Color; }
            });
            // 
            // labelForegroundText
            // 
            this.labelForegroundText.AutoSize = true;
            this.labelForegroundText.Location = new System.Drawing.Point(97, 65);
            this.labelForegroundText.Name = "labelForegroundText";
            this.labelForegroundText.Size = new System.Drawing.Size(65, 13);
            this.labelForegroundText.TabIndex = 54;
            this.labelForegroundText.Text = "Foreground:";
            // 
            // labelBackgroundText
            // 
            this.labelBackgroundText.AutoSize = true;
            this.labelBackgroundText.Location = new System.Drawing.Point(16, 65);
            this.labelBackgroundText.Name = "labelBackgroundText";
            this.labelBackgroundText.Size = new System.Drawing.Size(28, 13);
            this.labelBackgroundText.TabIndex = 53;
            this.labelBackgroundText.Text = "Text:";
            // 
            // TickerOptionsControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.labelColors);
            this.Controls.Add(this.panelError);
            this.Controls.Add(this.labelError);
            this.Controls.Add(this.panelBackground);
            this.Controls.Add(this.panelForeground);
            this.Controls.Add(this.labelForegroundText);
            this.Controls.Add(this.labelBackgroundText);
            this.Controls.Add(this.checkBoxNote);
            this.Controls.Add(this.checkBoxDirection);
            this.Controls.Add(this.checkBoxAntialias);
            this.Controls.Add(this.checkBoxSymbol);
            this.Controls.Add(this.checkBoxCompanyName);
            this.Controls.Add(this.comboBoxFontSize);
            this.Controls.Add(this.labelSize);
            this.Controls.Add(this.labelFont);
            this.Controls.Add(this.comboBoxFonts);
            this.Controls.Add(this.checkBoxVolume);
            this.Controls.Add(this.checkBoxChangeAmount);
            this.Controls.Add(this.checkBoxChangePercentage);
            this.Controls.Add(this.checkBoxPrice);
            this.Controls.Add(this.labelQuoteContent);
            this.Controls.Add(this.sliderScrollSpeed);
            this.Controls.Add(this.sliderOpacity);
            this.Controls.Add(this.labelOpacityHigh);
            this.Controls.Add(this.labelOpacityLow);
            this.Controls.Add(this.labelOpacity);
            this.Controls.Add(this.labelSpeedFast);
            this.Controls.Add(this.labelSpeedSlow);
            this.Controls.Add(this.labelScrollSpeed);
            this.Controls.Add(this.checkBoxAlwaysOnTop);
            this.Name = "TickerOptionsControl";
            this.Size = new System.Drawing.Size(301, 356);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
