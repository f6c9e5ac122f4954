/*
 * Owns the portfolio manager window and restores its saved position and size when created.
 */
namespace StockTicker.UI
{
    using StockTicker.Components.Portfolios;
    using StockTicker.Utility;

    public class PortfolioManagementWindowController : WindowController<PortfolioManagementWindow>
    {
        public PortfolioManagementWindowController(PortfolioManager manager, Settings settings)
            : base(settings)
        {
            this.window = new PortfolioManagementWindow(manager);
            
            this.LoadWindowPosition();
            this.LoadWindowSize();
        }

        public override bool Visible
        {
            get
            {
                return base.Visible;
            }

            set
            {
                // Rebuilding before each show discards edits left by a Cancel and picks up
                // portfolio changes made in the meantime.
                if (value)
                {
                    this.window.Populate();
                }

                base.Visible = value;
            }
        }
    }
}
