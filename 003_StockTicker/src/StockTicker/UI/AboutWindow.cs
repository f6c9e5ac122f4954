using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using NLog;
using System.Runtime.Remoting.Messaging;

using NLog.Config;
using NLog.Targets;
using System.IO;
using System.Diagnostics;
using Microsoft.Win32;
using System.Security.Cryptography;
using System.Security.Principal;

namespace StockTicker.UI
{
	public class AboutWindow : StockTicker.Controls.BaseForm
	{
		public event EventHandler ViewLogFileRequested;

		private IContainer components = null;
		private Label lblProductName;
		private Label lblVersion;
		private Label lblCompanyName;
		private StockTicker.Controls.CustomButton btnClose;
		private PictureBox picLogo;
		private Label lblEvalMessage;
		private LinkLabel lnkViewLogFile;
		
		public AboutWindow()
		{
			InitializeComponent();

			this.Text = "About " + StockTicker.Utility.ProductInfo.GetName();
			lblVersion.Text = "Version " + StockTicker.Utility.ProductInfo.GetVersion();
			lblProductName.Text = StockTicker.Utility.ProductInfo.GetName();
			lblCompanyName.Text = "Copyright " + StockTicker.Utility.ProductInfo.GetCompany();
		}
		
		/// <summary>
		/// The license text is set each time the form becomes visible rather than in the
		/// constructor, so a license change shows the next time the dialog is reopened.
		/// </summary>
		protected override void OnVisibleChanged(EventArgs e)
		{
			if(Visible) {
				if(StockTicker.Utility.LicenseKey.IsUserLicensed())
					lblEvalMessage.Text = "No license key required.";
				else
					lblEvalMessage.Text = "Evaluation version, " + StockTicker.Utility.ProductInfo.GetMaxNumberOfSymbols();
			}
			
			base.OnVisibleChanged(e);
		}

		protected override void Dispose(bool disposing)
		{
			if(disposing && components != null)
				components.Dispose();

			base.Dispose(disposing);
		}

		private void btnClose_Click(object sender, EventArgs e)
		{
			Close();
		}

		private void lnkViewLogFile_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			// Copying the delegate to a local first means a subscriber removed between the null
			// check and the call cannot cause a null reference.
			EventHandler handler = ViewLogFileRequested;
			if(handler != null)
				handler(this, EventArgs.Empty);
		}

		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(AboutWindow));
			this.lblProductName = new Label();
			this.lblVersion = new Label();
			this.lblCompanyName = new Label();
			this.btnClose = new StockTicker.Controls.CustomButton();
			this.picLogo = new PictureBox();
			this.lblEvalMessage = new Label();
			this.lnkViewLogFile = new LinkLabel();
			((ISupportInitialize)this.picLogo).BeginInit();
			this.SuspendLayout();
			// 
			// lblProductName
			// 
			this.lblProductName.AutoSize = true;
			this.lblProductName.BackColor = Color.Transparent;
			this.lblProductName.Location = new Point(106, 12);
			this.lblProductName.Name = "lblProductName";
			this.lblProductName.Size = new Size(111, 13);
			this.lblProductName.TabIndex = 0;
			this.lblProductName.Text = "Product Name";
			// 
			// lblVersion
			// 
			this.lblVersion.AutoSize = true;
			this.lblVersion.BackColor = Color.Transparent;
			this.lblVersion.Location = new Point(106, 31);
			this.lblVersion.Name = "lblVersion";
			this.lblVersion.Size = new Size(69, 13);
			this.lblVersion.TabIndex = 1;
			this.lblVersion.Text = "Version";
			// 
			// lblCompanyName
			// 
			this.lblCompanyName.AutoSize = true;
			this.lblCompanyName.BackColor = Color.Transparent;
			this.lblCompanyName.Location = new Point(12, 107);
			this.lblCompanyName.Name = "lblCompanyName";
			this.lblCompanyName.Size = new Size(129, 13);
			this.lblCompanyName.TabIndex = 2;
			this.lblCompanyName.Text = "Copyright";
			// 
			// btnClose
			// 
			this.btnClose.DialogResult = DialogResult.Cancel;
			this.btnClose.Location = new Point(208, 102);
			this.btnClose.Name = "btnClose";
			this.btnClose.Size = new Size(72, 23);
			this.btnClose.TabIndex = 3;
			this.btnClose.Text = "Close";
			this.btnClose.UseVisualStyleBackColor = true;
			this.btnClose.Click += new EventHandler(this.btnClose_Click);
			// 
			// picLogo
			// 
			this.picLogo.BackColor = Color.Transparent;
			this.picLogo.Image = StockTicker.Properties.Resources.Logo;
			this.picLogo.Location = new Point(15, 6);
			this.picLogo.Name = "picLogo";
			this.picLogo.Size = new Size(66, 65);
			this.picLogo.TabIndex = 4;
			this.picLogo.TabStop = false;
			// 
			// lblEvalMessage
			// 
			this.lblEvalMessage.AutoSize = true;
			this.lblEvalMessage.BackColor = Color.Transparent;
			this.lblEvalMessage.Location = new Point(106, 50);
			this.lblEvalMessage.Name = "lblEvalMessage";
			this.lblEvalMessage.Size = new Size(87, 13);
			this.lblEvalMessage.TabIndex = 5;
			this.lblEvalMessage.Text = "Evaluation version";
			// 
			// lnkViewLogFile
			// 
			this.lnkViewLogFile.AutoSize = true;
			this.lnkViewLogFile.BackColor = Color.Transparent;
			this.lnkViewLogFile.Location = new Point(106, 69);
			this.lnkViewLogFile.Name = "lnkViewLogFile";
			this.lnkViewLogFile.Size = new Size(70, 13);
			this.lnkViewLogFile.TabIndex = 6;
			this.lnkViewLogFile.TabStop = true;
			this.lnkViewLogFile.Text = "View log file";
			this.lnkViewLogFile.LinkClicked += new LinkLabelLinkClickedEventHandler(this.lnkViewLogFile_LinkClicked);
			// 
			// AboutWindow
			// 
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.CancelButton = this.btnClose;
			this.ClientSize = new Size(284, 130);
			this.Controls.Add(this.lnkViewLogFile);
			this.Controls.Add(this.lblEvalMessage);
			this.Controls.Add(this.picLogo);
			this.Controls.Add(this.btnClose);
			this.Controls.Add(this.lblCompanyName);
			this.Controls.Add(this.lblVersion);
			this.Controls.Add(this.lblProductName);
			this.Icon = (Icon)resources.GetObject("$this.Icon");
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "AboutWindow";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.SizeGripStyle = SizeGripStyle.Hide;
			this.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "About";
			((ISupportInitialize)this.picLogo).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}

	public class AboutWindowController : WindowController<AboutWindow>
	{
		private static Logger logger = LogManager.GetCurrentClassLogger();

		public AboutWindowController(StockTicker.Utility.Settings settings, StockTicker.Components.ComponentManager componentManager)
			: base(settings)
		{
			window = new AboutWindow();
			LoadWindowPosition();
			window.ViewLogFileRequested += new EventHandler(OnViewLogFileRequested);
		}

		private void OnViewLogFileRequested(object sender, EventArgs e)
		{
			try {
				string sourcePath = Path.Combine(StockTicker.Utility.Storage.GetStoragePath(), StockTicker.Utility.Logging.LogFileName);
				string tempPath = Path.Combine(Path.GetTempPath(), StockTicker.Utility.Logging.LogFileName);
				logger.Info("Copying log file from " + sourcePath + " to " + tempPath);
				// Overwrite is true, so repeated clicks replace the earlier temp copy instead of
				// failing because the file already exists.
				File.Copy(sourcePath, tempPath, true);
				// Starting a process on a file path opens it in the application associated with
				// its extension.
				Process.Start(tempPath);
			}
			catch(Exception ex) {
				logger.WarnException("Unable to open the log file.", ex);
				MessageBox.Show("Unable to open the log file:\n" + ex.ToString(), "Error");
			}
		}
	}
}
