/*
 * Holds one portfolio entry: a symbol on an exchange, with share count, purchase price, commission
 * and a note. The two shorter constructors pass zeros and an empty note down to the full one,
 * which checks every argument except the exchange before storing it.
 */
using System;

namespace StockTicker.Utility
{
    /// <summary>
    /// A class that wraps ticker symbol and number of shares owned as a structure
    /// </summary>
    public class Stock
    {
        public string Symbol;
        public Exchange Exchange;
        public int NumberOfShares;
        public double Commision;
        public double PurchasePrice;
        public string Note;

        public Stock(string symbol, Exchange exchange) : this(symbol, exchange, "") { }
        public Stock(string symbol, Exchange exchange, string note) : this(symbol, exchange, 0, 0, 0, note) { }
        /// <summary>
        /// Zero is allowed for shares, price and commission; only negative values, a null or empty
        /// symbol, or a null note throw. The fields are public, so these checks hold only at
        /// construction.
        /// </summary>
        public Stock(string symbol, Exchange exchange, int numberOfShares, double purchasePrice, double commision, string note)
        {
            if (symbol == null)
                throw new ArgumentNullException("symbol cannot be null");
            if (symbol.Length == 0)
                throw new ArgumentException("symbol cannot be null");
            if (numberOfShares < 0)
                throw new ArgumentOutOfRangeException("Number of shares cannot be negative");
            if (commision < 0)
                throw new ArgumentOutOfRangeException("Commision cannot be negative");
            if (purchasePrice < 0)
                throw new ArgumentOutOfRangeException("Cost cannot be negative");
            if (note == null)
                throw new ArgumentNullException("Note cannot be null");
            
            Symbol = symbol;
            Exchange = exchange;
            NumberOfShares = numberOfShares;
            Commision = commision;            
            PurchasePrice = purchasePrice;
            Note = note;
        }

        /// <summary>
        /// Lists and text controls that show a Stock display only its symbol.
        /// </summary>
        public override string ToString()
        {
            return Symbol;
        }
    }
}
