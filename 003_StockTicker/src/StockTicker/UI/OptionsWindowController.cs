/*
 * Builds the options window over the shared Settings and ComponentManager, then restores its saved
 * window position.
 */
namespace StockTicker.UI
{
    using StockTicker.Components;
    using StockTicker.Utility;

    public class OptionsWindowController : WindowController<OptionsWindow>
    {
        public OptionsWindowController(Settings settings, ComponentManager componentManager)
            : base(settings)
        {
            this.window = new OptionsWindow(settings, componentManager);
            
            LoadWindowPosition();
        }
    }
}
