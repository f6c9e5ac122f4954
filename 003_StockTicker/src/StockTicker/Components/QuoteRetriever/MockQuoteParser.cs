/*
 * Generates random quotes instead of parsing, ignoring the data string and returning one Ok quote
 * per stock in list order. Quotes persist in a cache, so later calls nudge the earlier values
 * rather than starting fresh.
 */
using System.Collections.Generic;
using StockTicker.Utility;

namespace StockTicker.Components.QuoteRetriever
{
    public class MockQuoteParser : IQuoteParser
    {
        private System.Random random = new System.Random();
        /// <summary>
        /// Keyed by the symbol followed by the exchange name, so ABC on TSX is stored under ABCTSX.
        /// </summary>
        private Dictionary<string, Quote> quoteCache = new Dictionary<string, Quote>();

        public List<Quote> ParseQuotes(string data, List<Stock> stocks)
        {
            List<Quote> quotes = new List<Quote>(stocks.Count);

            foreach (Stock stock in stocks)
            {
                if (quoteCache.ContainsKey(stock.Symbol + stock.Exchange))
                {
                    // The cached object is changed in place and returned again, so quote objects
                    // returned by earlier calls also show the new values.
                    Quote cachedQuote = quoteCache[stock.Symbol + stock.Exchange];

                    cachedQuote.Price += RandomHelper.NextDouble(random, -0.3, 0.3);
                    cachedQuote.Volume += random.Next(0, 10000);
                    cachedQuote.PercentChange += RandomHelper.NextDouble(random, -0.2, 0.2);
                    cachedQuote.Change += RandomHelper.NextDouble(random, -0.2, 0.2);
                    cachedQuote.Status = QuoteStatus.Ok;

                    quotes.Add(cachedQuote);
                }
                else
                {
                    Quote newQuote = new Quote();
                    newQuote.Price = RandomHelper.NextDouble(random, 0, 100);
                    // Next excludes its upper bound, so a new volume is always below 2,000,000.
                    newQuote.Volume = random.Next(0, 2000000);
                    newQuote.PercentChange = RandomHelper.NextDouble(random, -5, 5);
                    newQuote.Change = RandomHelper.NextDouble(random, -3, 3);
                    newQuote.Status = QuoteStatus.Ok;
                    newQuote.Symbol = stock.Symbol;
                    newQuote.Exchange = stock.Exchange;
                    newQuote.Name = stock.Symbol + " Mock Company";

                    quotes.Add(newQuote);
                    quoteCache[stock.Symbol + stock.Exchange] = newQuote;
                }
            }
            return quotes;
        }
    }
}
