/*
 * Maps the update-checking and start-with-Windows options between the option page's controls and
 * their stores. LoadSettings reads the startup flag from Settings and the update mode and day
 * count from the UpdateManager's configuration. SaveSettings builds a new UpdateSettings from the
 * radio choice and day box, and hands it to UpdateManager.Configure. CanSave checks the day box
 * before any save. The three radio buttons share one handler, which enables the day box only while
 * "Every" is checked.
 */
using System;
using System.Drawing;

using StockTicker.Components;
using StockTicker.Components.Updater;
using StockTicker.Utility;

namespace StockTicker.UI
{
	/// <summary>
	/// General Options page of the options window.
	/// </summary>
	public class GeneralOptionsControl : OptionsWindowTab
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.CheckBox startupCheckbox;
		private System.Windows.Forms.ColorDialog colorChooser;
		private System.Windows.Forms.Label checkForUpdatesFreqLabel;
		private System.Windows.Forms.Panel radioButtonGroup;
		private System.Windows.Forms.TextBox daysTextBox;
		private System.Windows.Forms.RadioButton checkForUpdatesXDays;
		private System.Windows.Forms.RadioButton checkForUpdatesOnStartup;
		private System.Windows.Forms.RadioButton dontCheckForUpdates;
		private System.Windows.Forms.Label label4;

		/// <summary>
		/// Initializes a new instance of the GeneralOptionsControl class.
		/// </summary>
		public GeneralOptionsControl()
		{
			InitializeComponent();
			BackColor = GraphicsObjects.PanelBackgroundColor;
			Title = "General Options";
			
			// Replaces the designer's placeholder text with one that includes the product name.
			startupCheckbox.Text = "Start " + ProductInfo.GetName() + " When Windows Starts";
			
			// Brings daysTextBox.Enabled in line with the default radio choice ("Never"), so the day
			// box starts disabled.
			checkForUpdates_CheckedChanged(this, EventArgs.Empty);
		}
		
		/// <summary>
		/// Load settings into this control.
		/// </summary>
		/// <param name="settings">The Settings collection to get information from.</param>
		/// <param name="componentManager">The ComponentManager to get information from.</param>
		/// <exception cref="System.ArgumentNullException"><paramref name="settings"/> cannot be null.</exception>
		/// <exception cref="System.ArgumentNullException"><paramref name="componentManager"/> cannot be null.</exception>
		public override void LoadSettings(Settings settings, ComponentManager componentManager)
		{
			if (settings == null)
				throw new ArgumentNullException("settings");
			if (componentManager == null)
				throw new ArgumentNullException("componentManager");

			// The startup flag lives in Settings, while the update options come from the
			// UpdateManager component.
			startupCheckbox.Checked = settings.Get<bool>(SettingsListener.StartWhenWindowsStartsSetting);

			// Any When value other than these three leaves the radio buttons and the day box as
			// they were.
			switch (componentManager.Get<UpdateManager>().GetConfiguration().When)
			{
				case WhenToCheckForUpdates.Off:
					// Setting a radio's Checked also raises checkForUpdates_CheckedChanged, which
					// sets Enabled from the "Every" radio; the explicit assignments give the same
					// result.
					daysTextBox.Enabled = false;
					dontCheckForUpdates.Checked = true;
					break;
				case WhenToCheckForUpdates.OnStartup:
					daysTextBox.Enabled = false;
					checkForUpdatesOnStartup.Checked = true;
					break;
				case WhenToCheckForUpdates.EveryXDays:
					daysTextBox.Enabled = true;
					checkForUpdatesXDays.Checked = true;
					break;
			}
			// The stored day count is shown even when the mode is Off or OnStartup, so it is
			// already there if the user later picks "Every".
			daysTextBox.Text = string.Empty + componentManager.Get<UpdateManager>().GetConfiguration().Days;
		}

		/// <summary>
		/// Save settings from this control.
		/// </summary>
		/// <param name="settings">The Settings collection to save information to.</param>
		/// <param name="componentManager">The ComponentManager to save information to.</param>
		/// <exception cref="System.ArgumentNullException"><paramref name="settings"/> cannot be null.</exception>
		public override void SaveSettings(Settings settings, ComponentManager componentManager)
		{
			if (settings == null)
				throw new ArgumentNullException("settings");

			// int.Parse throws on text such as "" or "abc"; CanSave rejects the same text from
			// this box.
			int xdays = int.Parse(daysTextBox.Text);

			UpdateSettings updateSettings = new UpdateSettings();
			// The last check time is copied from the UpdateManager, so the new configuration keeps
			// it and is not reset by this save.
			updateSettings.LastCheckDate = componentManager.Get<UpdateManager>().LastCheckTime;
			// The day count is saved whatever mode is chosen, not only for EveryXDays.
			updateSettings.Days = xdays;
			
			// Determine new update option
			if (dontCheckForUpdates.Checked)
			{
				updateSettings.When = WhenToCheckForUpdates.Off;
			}
			else if (checkForUpdatesOnStartup.Checked)
			{
				updateSettings.When = WhenToCheckForUpdates.OnStartup;
			}
			else if (checkForUpdatesXDays.Checked)
			{
				updateSettings.When = WhenToCheckForUpdates.EveryXDays;
			}
			
			// Update settings are applied before the startup flag is written to Settings.
			componentManager.Get<UpdateManager>().Configure(updateSettings);
			
			// Save other settings
			settings.Set<bool>(SettingsListener.StartWhenWindowsStartsSetting, startupCheckbox.Checked);
		}
		
		/// <summary>
		/// Check if the information entered into this control is valid and can be saved to the settings.
		/// </summary>
		/// <returns>Returns true if the information is valid.</returns>
		public override bool CanSave()
		{
			int xdays = 0;
			// The box must hold 1 to 365 even when it is disabled; for example "0", "366" and ""
			// all fail, while "7" passes. MaxLength 3 already limits typed values to at most 999.
			if (!int.TryParse(daysTextBox.Text, out xdays) || xdays < 1 || xdays > 365)
			{
				string errorMsg = "Value must be between " + 1 + " and " + 365 + ".";
				// Shows the message floating next to the day box and returns false.
				ShowErrorForm(daysTextBox, errorMsg);
				return false;
			}

			return true;
		}
		
		/// <summary>
		/// Event when a radio button is checked.
		/// </summary>
		private void checkForUpdates_CheckedChanged(object sender, EventArgs e)
		{
			// Shared by all three radio buttons, so the day box can be edited only in "Every X
			// days" mode.
			daysTextBox.Enabled = checkForUpdatesXDays.Checked;
		}
		
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">Whether or not to dispose managed resources.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		
		/// <summary>
		/// Initializes the component.
		/// </summary>
		private void InitializeComponent()
		{
			this.startupCheckbox = new System.Windows.Forms.CheckBox();
			this.colorChooser = new System.Windows.Forms.ColorDialog();
			this.checkForUpdatesFreqLabel = new System.Windows.Forms.Label();
			this.radioButtonGroup = new System.Windows.Forms.Panel();
			this.dontCheckForUpdates = new System.Windows.Forms.RadioButton();
			this.checkForUpdatesXDays = new System.Windows.Forms.RadioButton();
			this.checkForUpdatesOnStartup = new System.Windows.Forms.RadioButton();
			this.daysTextBox = new System.Windows.Forms.TextBox();
			this.label4 = new System.Windows.Forms.Label();
			this.radioButtonGroup.SuspendLayout();
			this.SuspendLayout();
			
			this.startupCheckbox.AutoSize = true;
			this.startupCheckbox.Location = new System.Drawing.Point(19, 10);
			this.startupCheckbox.Name = "startupCheckbox";
			this.startupCheckbox.Size = new System.Drawing.Size(152, 17);
			this.startupCheckbox.TabIndex = 0;
			this.startupCheckbox.Text = "Start when windows starts";
			this.startupCheckbox.UseVisualStyleBackColor = true;
			
			this.colorChooser.FullOpen = true;
			this.colorChooser.ShowHelp = true;

			this.checkForUpdatesFreqLabel.AutoSize = true;
			this.checkForUpdatesFreqLabel.Location = new System.Drawing.Point(16, 44);
			this.checkForUpdatesFreqLabel.Name = "label1";
			this.checkForUpdatesFreqLabel.Size = new System.Drawing.Size(96, 13);
			this.checkForUpdatesFreqLabel.TabIndex = 1;
			this.checkForUpdatesFreqLabel.Text = "Check for Updates:";
			
			this.radioButtonGroup.Controls.Add(this.label4);
			this.radioButtonGroup.Controls.Add(this.daysTextBox);
			this.radioButtonGroup.Controls.Add(this.checkForUpdatesXDays);
			this.radioButtonGroup.Controls.Add(this.checkForUpdatesOnStartup);
			this.radioButtonGroup.Controls.Add(this.dontCheckForUpdates);
			this.radioButtonGroup.Location = new System.Drawing.Point(19, 60);
			this.radioButtonGroup.Name = "radioButtonGroup";
			this.radioButtonGroup.Size = new System.Drawing.Size(135, 78);
			this.radioButtonGroup.TabIndex = 2;
			
			this.label4.AutoSize = true;
			this.label4.Location = new System.Drawing.Point(99, 55);
			this.label4.Name = "label2";
			this.label4.Size = new System.Drawing.Size(29, 13);
			this.label4.TabIndex = 3;
			this.label4.Text = "days";

			this.daysTextBox.Location = new System.Drawing.Point(65, 52);
			this.daysTextBox.MaxLength = 3;
			this.daysTextBox.Name = "xday";
			this.daysTextBox.Size = new System.Drawing.Size(30, 20);
			this.daysTextBox.TabIndex = 3;
			this.daysTextBox.Text = "7";
			
			this.checkForUpdatesXDays.AutoSize = true;
			this.checkForUpdatesXDays.Location = new System.Drawing.Point(9, 53);
			this.checkForUpdatesXDays.Name = "xdayradio";
			this.checkForUpdatesXDays.Size = new System.Drawing.Size(52, 17);
			this.checkForUpdatesXDays.TabIndex = 2;
			this.checkForUpdatesXDays.Text = "Every";
			this.checkForUpdatesXDays.UseVisualStyleBackColor = true;
			this.checkForUpdatesXDays.CheckedChanged += new System.EventHandler(this.checkForUpdates_CheckedChanged);

			this.checkForUpdatesOnStartup.AutoSize = true;
			this.checkForUpdatesOnStartup.Location = new System.Drawing.Point(9, 30);
			this.checkForUpdatesOnStartup.Name = "updatestartup";
			this.checkForUpdatesOnStartup.Size = new System.Drawing.Size(76, 17);
			this.checkForUpdatesOnStartup.TabIndex = 1;
			this.checkForUpdatesOnStartup.Text = "On startup";
			this.checkForUpdatesOnStartup.UseVisualStyleBackColor = true;
			this.checkForUpdatesOnStartup.CheckedChanged += new System.EventHandler(this.checkForUpdates_CheckedChanged);

			this.dontCheckForUpdates.AutoSize = true;
			this.dontCheckForUpdates.Checked = true;
			this.dontCheckForUpdates.Location = new System.Drawing.Point(9, 7);
			this.dontCheckForUpdates.Name = "never_update";
			this.dontCheckForUpdates.Size = new System.Drawing.Size(54, 17);
			this.dontCheckForUpdates.TabIndex = 0;
			this.dontCheckForUpdates.TabStop = true;
			this.dontCheckForUpdates.Text = "Never";
			this.dontCheckForUpdates.UseVisualStyleBackColor = true;
			this.dontCheckForUpdates.CheckedChanged += new System.EventHandler(this.checkForUpdates_CheckedChanged);
			
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.radioButtonGroup);
			this.Controls.Add(this.checkForUpdatesFreqLabel);
			this.Controls.Add(this.startupCheckbox);
			this.Name = "GeneralOptionsControl";
			this.Size = new System.Drawing.Size(263, 228);
			this.radioButtonGroup.ResumeLayout(false);
			this.radioButtonGroup.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
	}
}
