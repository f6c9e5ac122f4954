using System;

namespace StockTicker.Utility
{
    /// <summary>
    /// Contains pricing data for a specific stock at the time the quote parser
    /// created the object
    /// </summary>
    public class Quote
    {
        public string    Symbol;
        public string    Name;
        public Exchange  Exchange;
        public double    Price;
        public Int64?    Volume;
        public double    Change;
        public double    PercentChange;
        public QuoteStatus Status;
        public String    Note;
    }
}
