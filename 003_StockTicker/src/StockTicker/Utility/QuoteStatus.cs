/*
 * Outcome of fetching one quote: success, or a symbol, network or exchange error.
 */
namespace StockTicker.Utility
{
    public enum QuoteStatus : int
    {
        Ok = 0,
        BadSymbol = 1,
        NetworkError = 2,
        BadExchange = 3,
    }
}
