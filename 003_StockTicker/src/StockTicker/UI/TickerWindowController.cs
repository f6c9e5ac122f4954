using StockTicker.Components;
using StockTicker.Utility;

namespace StockTicker.UI
{
    public class TickerWindowController : WindowController<TickerWindow>
    {
        public TickerWindowController(Settings settings, ComponentManager componentManager)
            : base(settings)
        {
            window = new TickerWindow();
            LoadWindowPosition();
            LoadWindowSize();
        }
    }
}
