using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using NLog;

using StockTicker.Components.BugReporter;
using StockTicker.Controls;

namespace StockTicker.UI
{
	/// <summary>
	/// Window for submitting a bug report.
	/// </summary>
	public class BugReportWindow : BaseForm
	{
		/// <summary>
		/// Handler for <seealso cref="BugReportWindow.SubmitBugReport"/>.
		/// </summary>
		/// <param name="sender">This object.</param>
		/// <param name="data">Stores all information gathered by this window.</param>
		public delegate void SubmitBugReportHandler(object sender, BugReportData data);

		/// <summary>
		/// Occurs when the user clicks the Submit button.
		/// </summary>
		public event SubmitBugReportHandler SubmitBugReport;

		private IContainer components;
		private TextBox descriptionTextBox;
		private CustomButton submitButton;
		private CustomButton cancelButton;
		private Label label1;
		private Label label2;
		private Label label3;
		private TextBox emailTextBox;

		/// <summary>
		/// Initializes a new instance of the BugReportWindow class.
		/// </summary>
		public BugReportWindow()
		{
			// The controls, labels and Submit/Cancel handlers all exist only after this call.
			InitializeComponent();
		}

		/// <summary>
		/// Clears the text boxes.
		/// </summary>
		internal void Reset()
		{
			emailTextBox.Text = string.Empty;
			descriptionTextBox.Text = string.Empty;
		}

		/// <summary>
		/// Handles the Cancel button's Click event.
		/// </summary>
		/// <param name="sender">The object that raised the event.</param>
		/// <param name="e">Information about the event.</param>
		private void cancel_Click(object sender, EventArgs e)
		{
			Hide();
		}

		/// <summary>
		/// Handles the Submit button's Click event.
		/// </summary>
		/// <param name="sender">The object that raised the event.</param>
		/// <param name="e">Information about the event.</param>
		private void submit_Click(object sender, EventArgs e)
		{
			// Hide this window
			Hide();

			// Get the data entered by the user in this window
			BugReportData data = new BugReportData();
			// TextBox.Text returns an empty string rather than null, so the Length checks below
			// cannot throw.
			data.EmailAddress = emailTextBox.Text;
			data.Description = descriptionTextBox.Text;

			// If the user didn't enter anything, then there's nothing to tell the developers, so just ignore it.
			if (data.EmailAddress.Length == 0 && data.Description.Length == 0)
			{
				// The window is already hidden and the typed text is kept. The controller's Show
				// calls Reset before the window appears again.
				return;
			}

			// Send the Bug Report
			if (SubmitBugReport != null)
			{
				// With no subscriber the report goes nowhere, but the fields are still cleared
				// below.
				SubmitBugReport(this, data);
			}

			// Clear the form for the next report
			emailTextBox.Text = string.Empty;
			descriptionTextBox.Text = string.Empty;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// InitializeComponent never assigns components, so this null check is what keeps
			// disposal from throwing.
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
			ComponentResourceManager resources = new ComponentResourceManager(typeof(BugReportWindow));
			descriptionTextBox = new TextBox();
			submitButton = new CustomButton();
			cancelButton = new CustomButton();
			label1 = new Label();
			label2 = new Label();
			label3 = new Label();
			emailTextBox = new TextBox();
			SuspendLayout();

			descriptionTextBox.Anchor = ((AnchorStyles.Top | AnchorStyles.Bottom)
			| AnchorStyles.Left)
			| AnchorStyles.Right;
			descriptionTextBox.Location = new Point(12, 117);
			descriptionTextBox.Multiline = true;
			descriptionTextBox.Name = "descriptionTextBox";
			descriptionTextBox.Size = new Size(266, 154);
			descriptionTextBox.TabIndex = 1;

			submitButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			submitButton.Location = new Point(120, 277);
			submitButton.Name = "submitButton";
			submitButton.Size = new Size(77, 23);
			submitButton.TabIndex = 2;
			submitButton.Text = "Send";
			submitButton.UseVisualStyleBackColor = true;
			submitButton.Click += new EventHandler(submit_Click);

			cancelButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			cancelButton.DialogResult = DialogResult.Cancel;
			cancelButton.Location = new Point(203, 277);
			cancelButton.Name = "cancelButton";
			cancelButton.Size = new Size(77, 23);
			cancelButton.TabIndex = 3;
			cancelButton.Text = "Cancel";
			cancelButton.UseVisualStyleBackColor = true;
			cancelButton.Click += new EventHandler(cancel_Click);

			label1.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
			| AnchorStyles.Right);
			label1.BackColor = Color.Transparent;
			label1.Location = new Point(9, 7);
			label1.Name = "label1";
			label1.Size = new Size(269, 34);
			label1.TabIndex = 3;
			label1.Text = "Please fill out this form to send a bug-report to the developers.";

			label2.AutoSize = true;
			label2.BackColor = Color.Transparent;
			label2.Location = new Point(9, 99);
			label2.Name = "label2";
			label2.Size = new Size(116, 13);
			label2.TabIndex = 4;
			label2.Text = "Describe your problem";

			label3.AutoSize = true;
			label3.BackColor = Color.Transparent;
			label3.Location = new Point(9, 45);
			label3.Name = "label3";
			label3.Size = new Size(149, 13);
			label3.TabIndex = 5;
			label3.Text = "Your email address (Optional)";

			emailTextBox.Anchor = ((AnchorStyles.Top | AnchorStyles.Left)
			| AnchorStyles.Right);
			emailTextBox.Location = new Point(12, 63);
			emailTextBox.Name = "emailTextBox";
			emailTextBox.Size = new Size(266, 20);
			emailTextBox.TabIndex = 0;

			AutoScaleDimensions = new SizeF(6f, 13f);
			AutoScaleMode = AutoScaleMode.Font;
			CancelButton = cancelButton;
			ClientSize = new Size(292, 305);
			Controls.Add(emailTextBox);
			Controls.Add(label3);
			Controls.Add(label2);
			Controls.Add(label1);
			Controls.Add(cancelButton);
			Controls.Add(submitButton);
			Controls.Add(descriptionTextBox);
			Icon = ((Icon)(resources.GetObject("$this.Icon")));
			MinimumSize = new Size(292, 220);
			Name = "BugReportWindow";
			Text = "Bug Report";
			ResumeLayout(false);
			PerformLayout();
		}
	}
}
