/*
 * Holds one ticker entry: its display text, its tick state and its attached quote. Both
 * constructors start the tick state at NoChange and leave Quote null.
 */
using System;

namespace StockTicker.Utility
{
    public class TickerSymbol
    {
        public String Text;
        public TickType TickType;
        public Quote Quote;

        public TickerSymbol()
        {
            this.Text = String.Empty;
            this.TickType = Utility.TickType.NoChange;
        }
        public TickerSymbol(String text)
        {
            this.Text = text;
            this.TickType = Utility.TickType.NoChange;
        }
    }
}
