/*
 * Price movement state of a ticker item: unchanged, up, down, or error.
 */
namespace StockTicker.Utility
{
    public enum TickType : int
    {
        NoChange = 0,
        Up = 1,
        Down = 2,
        Error = 3
    }
}
