/*
 * Registers the product from a license key and a user name. The key is checked with
 * LicenseKey.IsValidLicenseKey against the product code. On success the window hides, thanks the
 * user and saves both values. Otherwise it shows an error and stays open. The constructor builds
 * the purchase text at run time and limits the clickable area to the URL at its end. Clicking that
 * area starts a process with the URL as its file name.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;

using StockTicker.Utility;
using StockTicker.Core.Utility;
using StockTicker.Controls;

namespace StockTicker.UI
{
	/// <summary>
	/// Window for entering license keys.
	/// </summary>
	public class LicenseKeyWindow : BaseForm
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.TextBox keyBox;
		private System.Windows.Forms.TextBox nameBox;
		private CustomButton ok;
		private CustomButton cancel;
		private System.Windows.Forms.Label keyLabel;
		private System.Windows.Forms.Label nameLabel;
		private System.Windows.Forms.Label companyLabel;
		private System.Windows.Forms.LinkLabel link;

		/// <summary>
		/// Initializes a new instance of the LicenseKeyWindow class.
		/// </summary>
		public LicenseKeyWindow()
		{
			InitializeComponent();
			// Replaces the designer's window title with one that includes the product name.
			Text = "Register " + ProductInfo.GetName();
			
			// Customize the link's message.
			link.Text =
				"You can buy a " + ProductInfo.GetName() + " license key (which will give you immediate access to all new" +
				" versions, including features that will be added in the future),  from the Brightfield Software website at:\n\n" +
				ProductInfo.GetCompanyUrl();
			
			// Find the index of the start and end of the URL in the link's text
			link.LinkArea = new LinkArea(link.Text.IndexOf(ProductInfo.GetCompanyUrl()), ProductInfo.GetCompanyUrl().Length);
		}

		/// <summary>
		/// Handles the ok button's Click event.
		/// </summary>
		/// <param name="sender">The object that raised the event.</param>
		/// <param name="e">Information about the event.</param>
		private void ok_Click(object sender, EventArgs e)
		{
			// This runs from the button labelled Register, the field named cancel, which is also
			// the AcceptButton, so pressing Enter triggers it. The key and name are passed exactly
			// as typed, with no trimming.
			if (LicenseKey.IsValidLicenseKey(ProductInfo.GetProductCode(), keyBox.Text, nameBox.Text))
			{
				Hide();
				// The key is saved only after the user dismisses this message box.
				MessageBox.Show(ProductInfo.GetName() + " successfully registered.  Thank you!", "Information");
				LicenseKey.SaveLicenseKey(keyBox.Text, nameBox.Text);
			}
			else
			{
				// The window stays open, so the user can correct the entry and try again.
				MessageBox.Show("That is not a valid license key for " + ProductInfo.GetName() + ".  Please enter a valid license key.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		/// <summary>
		/// Handles the cancel button's Click event.
		/// </summary>
		/// <param name="sender">The object that raised the event.</param>
		/// <param name="e">Information about the event.</param>
		private void cancel_Click(object sender, EventArgs e)
		{
			// Hide this window
			Hide();
		}
		
		/// <summary>
		/// Handles the link's LinkClicked event.
		/// </summary>
		/// <param name="sender">The object that raised the event.</param>
		/// <param name="e">Information about the event.</param>
		void Link_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			// Open the link
			Process proc = new Process();
			proc.StartInfo = new ProcessStartInfo();
			proc.StartInfo.FileName = ProductInfo.GetCompanyUrl();
			// With shell execution, which .NET Framework's Process uses by default, the URL opens
			// in the system's default handler.
			proc.Start();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LicenseKeyWindow));
			this.keyBox = new System.Windows.Forms.TextBox();
			this.nameBox = new System.Windows.Forms.TextBox();
			this.ok = new CustomButton();
			this.cancel = new CustomButton();
			this.keyLabel = new System.Windows.Forms.Label();
			this.nameLabel = new System.Windows.Forms.Label();
			this.companyLabel = new System.Windows.Forms.Label();
			this.link = new System.Windows.Forms.LinkLabel();
			this.SuspendLayout();
			this.keyBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.keyBox.Location = new System.Drawing.Point(94, 75);
			this.keyBox.Name = "keyBox";
			this.keyBox.Size = new System.Drawing.Size(317, 20);
			this.keyBox.TabIndex = 0;
			this.nameBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.nameBox.Location = new System.Drawing.Point(93, 102);
			this.nameBox.Name = "nameBox";
			this.nameBox.Size = new System.Drawing.Size(317, 20);
			this.nameBox.TabIndex = 1;
			this.ok.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.ok.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.ok.Location = new System.Drawing.Point(342, 133);
			this.ok.Name = "ok";
			this.ok.Size = new System.Drawing.Size(75, 23);
			this.ok.TabIndex = 2;
			this.ok.Text = "Cancel";
			this.ok.UseVisualStyleBackColor = true;
			this.ok.Click += new System.EventHandler(this.cancel_Click);
			this.cancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.cancel.Location = new System.Drawing.Point(261, 133);
			this.cancel.Name = "cancel";
			this.cancel.Size = new System.Drawing.Size(75, 23);
			this.cancel.TabIndex = 3;
			this.cancel.Text = "Register";
			this.cancel.UseVisualStyleBackColor = true;
			this.cancel.Click += new System.EventHandler(this.ok_Click);
			this.keyLabel.BackColor = System.Drawing.Color.Transparent;
			this.keyLabel.Location = new System.Drawing.Point(16, 77);
			this.keyLabel.Name = "label1";
			this.keyLabel.Size = new System.Drawing.Size(64, 17);
			this.keyLabel.TabIndex = 4;
			this.keyLabel.Text = "License key:";
			this.keyLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.nameLabel.BackColor = System.Drawing.Color.Transparent;
			this.nameLabel.Location = new System.Drawing.Point(16, 106);
			this.nameLabel.Name = "label2";
			this.nameLabel.Size = new System.Drawing.Size(71, 13);
			this.nameLabel.TabIndex = 5;
			this.nameLabel.Text = "Full user name:";
			this.nameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.companyLabel.BackColor = System.Drawing.Color.Transparent;
			this.companyLabel.Location = new System.Drawing.Point(16, 9);
			this.companyLabel.Name = "label3";
			this.companyLabel.Size = new System.Drawing.Size(410, 23);
			this.companyLabel.TabIndex = 6;
			this.companyLabel.Text = "You can buy a StockTicker license key (which will give you immediate access to all new versions, including features that will be added in the future), from the Brightfield Software website at:";
			this.link.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.link.BackColor = System.Drawing.Color.Transparent;
			this.link.LinkArea = new System.Windows.Forms.LinkArea(0, 0);
			this.link.Location = new System.Drawing.Point(16, 32);
			this.link.Name = "link";
			this.link.Size = new System.Drawing.Size(395, 40);
			this.link.TabIndex = 7;
			this.link.Text = "http://www.brightfield.example/store1";
			this.link.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.Link_LinkClicked);
			this.AcceptButton = this.cancel;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.ok;
			this.ClientSize = new System.Drawing.Size(423, 162);
			this.Controls.Add(this.link);
			this.Controls.Add(this.companyLabel);
			this.Controls.Add(this.nameLabel);
			this.Controls.Add(this.keyLabel);
			this.Controls.Add(this.cancel);
			this.Controls.Add(this.ok);
			this.Controls.Add(this.nameBox);
			this.Controls.Add(this.keyBox);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "LicenseKeyWindow";
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
			this.Text = "LicenseKeyWindow";
			this.ResumeLayout(false);
			this.PerformLayout();

		}
	}
}
