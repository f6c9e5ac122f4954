using StockTicker.Components;
using StockTicker.Utility;

namespace StockTicker.UI
{
	/// <summary>
	/// Handles the window's User Interface, and controls how and when it appears.
	/// </summary>
	public class LicenseKeyWindowController : WindowController<LicenseKeyWindow>
	{
		/// <summary>
		/// Initializes a new instance of the LicenseKeyWindowController class.
		/// </summary>
		/// <param name="settings">Used to get any needed settings, and set any new settings.</param>
		/// <param name="componentManager">Used to get any needed information from a component.</param>
		public LicenseKeyWindowController(Settings settings, ComponentManager componentManager)
			: base(settings)
		{
			// Only the saved position is restored, not the size. The window uses a fixed dialog
			// border.
			window = new LicenseKeyWindow();
			LoadWindowPosition();
		}
	}
}
