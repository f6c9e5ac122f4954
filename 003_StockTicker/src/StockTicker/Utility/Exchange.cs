/*
 * Stock exchanges a symbol can belong to, each with an explicit integer value.
 */
namespace StockTicker.Utility
{
    public enum Exchange : int
    {
        NASDAQ = 0,
        TSX = 1,
        TSXV = 2,
        PinkSheets = 3,
        OTC = 4,
        Frankfurt = 5,
        London = 6,
        ASX = 7,
        Madrid = 8
    }
}
