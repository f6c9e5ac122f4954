/*
 * Stands in for a quote source: each call waits a random 5 to 199 milliseconds and returns the
 * same fixed text, ignoring the stocks.
 */
using System.Collections.Generic;
using System.Threading;
using StockTicker.Utility;

namespace StockTicker.Components.QuoteRetriever
{
    public class MockQuoteDownloader : IQuoteDownloader
    {
        private System.Random random = new System.Random();

        public string DownloadQuotes(List<Stock> stocks)
        {
            System.Threading.Thread.Sleep(random.Next(5, 200));
            return "Dummy";
        }

        public void OpenQuoteInWebBrowser(Quote quote)
        {
        }
    }
}
