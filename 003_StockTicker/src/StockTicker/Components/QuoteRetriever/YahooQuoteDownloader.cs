#region Using directives

using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Text;
using NLog;
using StockTicker.Utility;

#endregion

namespace StockTicker.Components.QuoteRetriever
{
	/// <summary>
	/// Holds the quotes retrieved at a given time.
	/// </summary>
	public class QuotesRetrievedEventArgs : EventArgs
	{
		public DateTime Time;

		public List<Quote> Quotes;

		public QuotesRetrievedEventArgs(DateTime time,
		                                List<Quote> quotes)
		{
			Time   = time;
			Quotes = quotes;
		}

	}


	/// <summary>
	/// Retrieves quotes from the Yahoo website, using its CSV export feature.
	/// </summary>
	public class YahooQuoteDownloader : IQuoteDownloader
	{
		private static readonly string QuoteRetrieverBaseUrl = "http://download.finance.yahoo.com/d/quotes.csv?s=";
		private static readonly string YahooFinanceBaseUrl = "http://finance.yahoo.com/q?s=";

		private static readonly Logger log = LogManager.GetCurrentClassLogger();
		private readonly Network network;


		public YahooQuoteDownloader(Network network)
		{
			this.network = network;
		}

		/// <summary>
		/// Builds the quote download URL from the symbols of the given stocks,
		/// each followed by its exchange extension and a comma.
		/// </summary>
		/// <param name="stocks"></param>
		/// <returns></returns>
		private string buildUrl(List<Stock> stocks)
		{
			// The capacity is only a starting size estimated at nine characters per symbol; longer
			// symbols just make the builder grow.
			var url = new StringBuilder(stocks.Count * 9 + QuoteRetrieverBaseUrl.Length);
			url.Append(QuoteRetrieverBaseUrl);
			foreach (var stock in stocks)
			{
				url.Append(formatSymbolForYahoo(stock.Symbol, stock.Exchange));
				url.Append(buildExchangeExtension(stock.Exchange));
				// Every symbol, including the last, is followed by a comma, so the URL always ends
				// in one.
				url.Append(',');
			}
			return url.ToString();
		}

		/// <summary>
		/// Replaces the dot in a symbol with the dash Yahoo expects.
		/// 
		/// For London, a trailing dot is stripped instead.
		/// </summary>
		/// <param name="symbol"></param>
		/// <param name="exchange"></param>
		/// <returns></returns>
		private string formatSymbolForYahoo(string symbol, Exchange exchange)
		{
			// London symbols may carry a trailing dot that Yahoo doesn't
			// accept, so strip it out.
			if (exchange == Exchange.London && symbol.EndsWith("."))
				return symbol.Substring(0, symbol.Length - 1);

			// A symbol with no dot comes back unchanged, so this is applied to every exchange
			// except the London trailing-dot case.
			return symbol.Replace(".", "-");
		}

		/// <summary>
		/// Provides the Yahoo symbol suffix that identifies the given exchange.
		/// </summary>
		/// <param name="exchange"></param>
		/// <returns></returns>
		private static string buildExchangeExtension(Exchange exchange)
		{
			// NASDAQ and any exchange not listed get no suffix, so the parser reads an untagged
			// symbol back as NASDAQ.
			switch (exchange)
			{
				case Exchange.NASDAQ:
					return string.Empty;
				case Exchange.TSX:
					return ".TO";
				case Exchange.TSXV:
					return ".V";
				case Exchange.PinkSheets:
					return ".PK";
				case Exchange.OTC:
					return ".OB";
				case Exchange.Frankfurt:
					return ".F";
				case Exchange.London:
					return ".L";
				case Exchange.ASX:
					return ".AX";
				case Exchange.Madrid:
					return ".MA";
				default:
					return string.Empty;
			}
		}

		public string DownloadQuotes(List<Stock> stocks)
		{
			if (stocks == null)
				throw new ArgumentNullException();

			string results = string.Empty;
			// An empty portfolio skips the network call and returns an empty string, which the
			// parser turns into an empty quote list.
			if (stocks.Count > 0)
				results = network.GetWebPage(buildUrl(stocks));
			return results;
		}


		public void OpenQuoteInWebBrowser(Quote quote)
		{
			// The symbol goes through the same formatting and suffix as the download URL, so the
			// browser opens the same ticker that was downloaded.
			var url = YahooFinanceBaseUrl + formatSymbolForYahoo(quote.Symbol, quote.Exchange) + buildExchangeExtension(quote.Exchange);
			Process.Start(url);
		}


	}
}
