/*
 * Fetches raw quote text for a list of stocks in one MSN request, and opens one stock's MSN detail
 * page in the browser. Both the request URL and the page URL join an exchange prefix from
 * GetMsnExchange with the symbol. The downloaded text is returned unparsed.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Text;
using NLog;
using StockTicker.Utility;

namespace StockTicker.Components.QuoteRetriever
{
    public class MSNQuoteDownloader : IQuoteDownloader
    {
        private readonly Network _network;

        public MSNQuoteDownloader(Network network)
        {
            _network = network;
        }

        private static Logger Logger = LogManager.GetCurrentClassLogger();

        private static readonly string QUOTE_URL = "http://data.msn.com/external/standalone/tickerDataforMyQs.aspx?ajax=true&symbols=";
        private static readonly string MSN_FINANCE_URL = "http://finance.msn.com/stockdetails.aspx?perfview=6m&symbol=<exchange><symbol>";

        /// <summary>
        /// Appends each stock as prefix plus symbol plus a comma, in list order: a TSX stock ABC
        /// and a Frankfurt stock XYZ add CA:ABC,FRA:XYZ, after the base URL. The capacity is only a
        /// starting size.
        /// </summary>
        private string ConstructSymbolUrl(List<Stock> stocks)
        {
            StringBuilder url = new StringBuilder(stocks.Count * 9 + QUOTE_URL.Length);
            url.Append(QUOTE_URL);

            foreach (Stock stock in stocks)
            {
                url.Append(GetMsnExchange(stock.Exchange));
                url.Append(stock.Symbol);
                url.Append(',');
            }

            return url.ToString();
        }

        /// <summary>
        /// TSX and TSXV share one prefix; any exchange not listed gets no prefix, so the bare
        /// symbol is sent.
        /// </summary>
        private string GetMsnExchange(Exchange exchange)
        {
            switch (exchange)
            {
                case (Exchange.TSX):
                case (Exchange.TSXV):
                    return "CA:";
                case (Exchange.Frankfurt):
                    return "FRA:";
                case (Exchange.London):
                    return "LON:";
                case (Exchange.ASX):
                    return "AX:";
                case (Exchange.Madrid):
                    return "MCE:";
                default:
                    return string.Empty;
            }
        }

        /// <summary>
        /// Throws for null; an empty list returns an empty string without any network call.
        /// </summary>
        public string DownloadQuotes(List<Stock> stocks)
        {
            if (stocks == null)
                throw new ArgumentNullException();

            string data = string.Empty;

            if (stocks.Count > 0)
                data = _network.GetWebPage(ConstructSymbolUrl(stocks));

            return data;
        }

        public void OpenQuoteInWebBrowser(Quote quote)
        {
            // The placeholder pair is replaced with prefix plus symbol, and the resulting URL is
            // handed to the shell to open.
            string browserURL = MSN_FINANCE_URL.Replace("<exchange><symbol>", GetMsnExchange(quote.Exchange) + quote.Symbol);
            Process.Start(browserURL);
        }
    }
}
