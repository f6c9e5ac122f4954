using System;
using System.Collections.Generic;
using System.Linq;
using StockTicker.Utility;

namespace StockTicker.Components.Portfolios
{
    /// <summary>
    /// Encapsulates the idea of a portfolio: a named list of stocks
    /// with an id taken from a running counter.
    /// </summary>
    public class Portfolio
    {
        /// <summary>
        /// Shared counter for assigning ids; each new Portfolio takes its value and increments it,
        /// so ids depend on creation order.
        /// </summary>
        public static int NextId;

        private int _id;
        private string _name = string.Empty;
        private List<Stock> _stocks = new List<Stock>();

        /// <summary>
        /// Every construction uses up an id, including temporary portfolios such as the one
        /// GetPortfolio builds.
        /// </summary>
        public Portfolio()
        {
            _id = NextId;
            NextId++;
        }

        public Portfolio(string name)
            : this()
        {
            // A null name throws, but only after the constructor chain has already taken an id.
            if (name == null) throw new ArgumentNullException(@"name");
            _name = name;
        }

        public string Name
        {
            get { return _name; }
            set { _name = value; }
        }

        public List<Stock> Stocks
        {
            get { return _stocks; }
        }

        public int Id
        {
            get
            {
                return _id;
            }
            // The setter lets a caller replace the counter-assigned id, and NextId is not changed.
            set
            {
                _id = value;
            }
        }
    }

    /// <summary>
    /// List of portfolios that also records which portfolio is active.
    /// </summary>
    public class PortfolioList : List<Portfolio>
    {
        /// <summary>
        /// Index of the active portfolio in this list; nothing here keeps it within range when
        /// items are removed.
        /// </summary>
        private int _activePortfolio = 0;

        public PortfolioList() : base()
        {
            
        }

        public int ActivePortfolio
        {
            get { return _activePortfolio; }
            set { _activePortfolio = value; }
        }
    }
}
