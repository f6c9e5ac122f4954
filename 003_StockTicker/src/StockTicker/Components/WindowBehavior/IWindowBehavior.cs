using System;

namespace StockTicker.Components.WindowBehavior
{
    /// <summary>
    /// One behavior (drag, resize, context menu) that WindowBehaviorManager attaches to a window.
    /// </summary>
    public interface IWindowBehavior : IDisposable
    {
    }
}
