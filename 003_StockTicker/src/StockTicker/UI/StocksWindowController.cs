using StockTicker.Components;
using StockTicker.Utility;

namespace StockTicker.UI
{
  /// <summary>
  /// Creates the stocks window and applies the saved position and size before it is shown.
  /// </summary>
  public class StocksWindowController : WindowController<StocksWindow>
  {
    #region Constructors (1) 

    /// <summary>
    /// creates a new instance of the stocks window controller
    /// </summary>
    /// <param name="settings"></param>
    /// <param name="manager"></param>
    public StocksWindowController(Settings settings, ComponentManager manager) : base(settings)
    {
      this.window = new StocksWindow(settings, manager);
      // The window must exist first, since these calls place this.window.
      LoadWindowPosition();
      LoadWindowSize();
    }

    #endregion Constructors 

    #region Properties (1) 

    /// <summary>
    /// Set/Get internal value denoting whether the window is visible
    /// </summary>
    public override bool Visible
    {
      get
      {
        return base.Visible;
      }
      set
      {
        // This override only passes through to the base class. It exists so derived behaviour can
        // be added here later.
        base.Visible = value;
      }
    }

    #endregion Properties 

    #region Methods (2) 

    // Protected Methods (2) 

    /// <summary>
    /// Releases unmanaged and - optionally - managed resources
    /// </summary>
    /// <param name="disposing">True to release both managed and unmanaged resources;
    /// false to release only unmanaged resources.</param>
    protected override void Dispose(bool disposing)
    {
      // Visibility is saved before the base disposal, while the window is still available.
      SaveWindowVisibility();
      base.Dispose(disposing);
    }

    #endregion Methods 
  }
}
