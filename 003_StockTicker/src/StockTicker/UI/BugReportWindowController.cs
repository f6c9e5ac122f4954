using StockTicker.Components;
using StockTicker.Components.BugReporter;
using StockTicker.Utility;

namespace StockTicker.UI
{
	/// <summary>
	/// Handles window's User Interface, and controls how and when it appears.
	/// </summary>
	public class BugReportWindowController : WindowController<BugReportWindow>
	{
		/// <summary>
		/// Used to submit the bug report.
		/// </summary>
		private BugReportManager bugReportManager;

		/// <summary>
		/// Initializes a new instance of the BugReportWindowController class.
		/// </summary>
		/// <param name="settings">Used to get any needed settings, and set any new settings.</param>
		/// <param name="componentManager">Used to get any needed information from a component.</param>
		public BugReportWindowController(Settings settings, ComponentManager componentManager)
			: base(settings)
		{
			// This subscription lasts as long as the controller. Dispose removes it so the manager
			// stops calling back into a disposed controller.
			bugReportManager = componentManager.Get<BugReportManager>();
			bugReportManager.OnSendBugReportCompleted += bugReportManager_OnSendBugReportCompleted;

			// The window is assigned before its saved position and size are loaded, in that order.
			window = new BugReportWindow();
			LoadWindowPosition();
			LoadWindowSize();

			window.SubmitBugReport += window_SubmitBugReport;
		}

		#region Events

		/// <summary>
		/// Handles the event raised when the bug report finishes sending.
		/// </summary>
		/// <param name="sender">The object that raised the event.</param>
		/// <param name="e">Information about the event.</param>
		private void bugReportManager_OnSendBugReportCompleted(object sender, BugReportEventArgs e)
		{
			// Only success is reported to the user. A failed send shows nothing here.
			if (e.Success)
			{
				System.Windows.Forms.MessageBox.Show(
					"Thank you! Your bug has been submitted.",
					ProductInfo.GetName() + " Information",
					System.Windows.Forms.MessageBoxButtons.OK,
					System.Windows.Forms.MessageBoxIcon.Information);
			}
		}

		/// <summary>
		/// Handles the event raised when a bug report is submitted.
		/// </summary>
		/// <param name="sender">The object that raised the event.</param>
		/// <param name="e">Information about the event.</param>
		private void window_SubmitBugReport(object sender, BugReportData e)
		{
			bugReportManager.SendBugReport(e);
		}

		#endregion

		/// <summary>
		/// <para>Initializes and/or shows the window.</para>
		/// <para>Overrides this method to reset the window when it is shown.</para>
		/// </summary>
		public override void Show()
		{
			// If the window is already currently being shown, bring it to the front and return.
			if (window.Visible)
			{
				// Returning before Reset keeps text the user is still typing in an already open
				// window.
				window.BringToFront();
				return;
			}

			// Reset the window.
			window.Reset();

			// Show the window.
			Visible = true;
		}

		/// <summary>
		/// Dispose all the managed resources held by this object.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Both handlers are detached only when disposing managed state. Each is guarded
			// because either field may be null.
			if (disposing)
			{
				if (window != null)
				{
					window.SubmitBugReport -= window_SubmitBugReport;
				}

				if (bugReportManager != null)
				{
					bugReportManager.OnSendBugReportCompleted -= bugReportManager_OnSendBugReportCompleted;
				}
			}
			base.Dispose(disposing);
		}
	}
}
