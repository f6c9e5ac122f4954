using System;

namespace StockTicker.Components
{
    /// <summary>
    /// A part of the program that ComponentManager creates, holds and disposes.
    /// </summary>
    public interface IComponent : IDisposable
    {
    }
}
