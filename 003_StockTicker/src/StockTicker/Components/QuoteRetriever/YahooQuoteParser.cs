#region Using directives

using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using NLog;
using StockTicker.Utility;

#endregion

namespace StockTicker.Components.QuoteRetriever
{
	/// <summary>
	/// Parses quote information as  returned as CSV from Yahoo.
	/// This class can parse quote info that contains stocks from North America and abroad
	/// </summary>
	public class YahooQuoteParser : IQuoteParser
	{
		public YahooQuoteParser()
		{
		}

		/// <summary>
		/// Parses the downloaded CSV data line by line. Each line holds, in order:
		/// name, symbol, price, volume, change and percent change.
		/// Lines with fewer fields are skipped.
		/// </summary>
		/// <param name="data"></param>
		/// <param name="stocks"></param>
		/// <returns></returns>
		public List<Quote> ParseQuotes(string data, List<Stock> stocks)
		{
			if (data == null)
				throw new ArgumentNullException("data");
			if (stocks == null)
				throw new ArgumentNullException("stocks");

			var quotes = new List<Quote>();

			// parse it line by line
			var lines = data.Split('\n');
			foreach (var line in lines)
			{
				var quote   = new Quote();
				// Field commas must become tabs before the quote characters are removed, because
				// afterwards a comma inside a name can no longer be told from a separator.
				var newLine = replaceCommasOutsideQuotes(line);
				// clear out all of the markup characters. At this point they are useless and will
				// inhibit quote symbol matching later on.
				var split    = newLine.Replace("\"", string.Empty).Split('\t');
				// Blank lines, including the one left after a trailing newline, split into a
				// single field and are dropped here.
				if (split.Length >= 6)
				{
					quote.Name = parseNameFromYahooQuoteName(split[0]);
					parseYahooSymbol(quote, split[1]);
					// The suffix must be removed first; turning dashes into dots earlier would
					// make "BAC-PRB.TO" ambiguous to split.
					restoreDotsInSymbol(quote);

					// attach the note of the matching stock in the portfolio
					quote.Note = parseNoteIntoQuote(stocks, quote.Symbol, quote.Exchange);

					// manage invalid symbols. Yahoo returns N/A for the volume and the change
					// of symbols it doesn't know.
					if (split[3].Contains("N/A") && split[4].Contains("N/A"))
					{
						quote.Status = QuoteStatus.BadSymbol;
					}
					else
					{
						quote.Price = convertStringToDouble(split[2]);
						quote.Volume = convertStringToLong(split[3]);
						quote.Change = convertStringToDouble(split[4]);
						quote.PercentChange = convertStringToDouble(split[5].Replace("%", string.Empty));
						quote.Status = QuoteStatus.Ok;
					}


					quotes.Add(quote);
				}
			}

			return quotes;
		}

		private double convertStringToDouble(string num)
		{
			double number = 0;
			// A field that fails to parse, such as N/A, leaves the value at zero rather than
			// throwing.
			double.TryParse(num, NumberStyles.Any, CultureInfo.InvariantCulture, out number);
			return number;
		}

		private long convertStringToLong(string num)
		{
			long number = 0;
			long.TryParse(num, NumberStyles.Any, CultureInfo.InvariantCulture, out number);
			return number;
		}


		private string parseNoteIntoQuote(List<Stock> portfolio, string symbol, Exchange exchange)
		{
			// Symbols match regardless of case, but the exchange must match exactly; the first
			// matching stock supplies the note.
			var matchingStock = portfolio.Find(stock => stock.Symbol.Equals(symbol, StringComparison.OrdinalIgnoreCase) && stock.Exchange == exchange);
			if (matchingStock != null)
				return matchingStock.Note;
			return string.Empty;
		}


		/// <summary>
		/// Replaces the commas that separate fields with tabs, leaving commas inside quoted strings
		/// (such as "Loblaw Companies,Limited") untouched -- to allow for easy parsing later on
		/// </summary>
		/// <param name="quoteRecord"></param>
		/// <returns></returns>
		private string replaceCommasOutsideQuotes(string quoteRecord)
		{
			var recordBuilder = new StringBuilder(quoteRecord);
			var inQuotedSegment = false;
			for (var i = 0; i < quoteRecord.Length; i++)
			{
				// A quote character toggles the state, so "Loblaw Companies,Limited" keeps its
				// comma while the commas around it become tabs.
				if (recordBuilder[i] == '\"')
				{
					if (!inQuotedSegment)
						inQuotedSegment = true;
					else
						inQuotedSegment = false;
				}
				else if (recordBuilder[i] == ',' && !inQuotedSegment)
				{
					recordBuilder[i] = '\t';
				}
			}
			return recordBuilder.ToString();
		}

		/// <summary>
		/// Yahoo uses a dash where the symbol has a dot, particularly in the case of preferred shares. BAC.PRB becomes BAC-PRB.
		/// This just changes symbols back to 'normal'.
		/// </summary>
		/// <param name="quote"></param>
		private void restoreDotsInSymbol(Quote quote)
		{
			quote.Symbol = quote.Symbol.Replace("-", ".");
		}

		private string parseNameFromYahooQuoteName(string name)
		{
			return name.TrimEnd(',');
		}


		private void parseYahooSymbol(Quote quote, string symbol)
		{
			// Yahoo tags symbols with a suffix to determine 
			// what exchange they're on.
			if (symbol.EndsWith(".TO"))
			{
				// The suffix length is removed with it: "RY.TO" gives "RY" on the TSX.
				quote.Symbol = symbol.Substring(0, symbol.Length - 3);
				quote.Exchange = Exchange.TSX;
			}
			else if (symbol.EndsWith(".V"))
			{
				quote.Symbol = symbol.Substring(0, symbol.Length - 2);
				quote.Exchange = Exchange.TSXV;
			}
			else if (symbol.EndsWith(".F"))
			{
				quote.Symbol = symbol.Substring(0, symbol.Length - 2);
				quote.Exchange = Exchange.Frankfurt;
			}
			else if (symbol.EndsWith(".L"))
			{
				quote.Symbol = symbol.Substring(0, symbol.Length - 2);
				quote.Exchange = Exchange.London;
			}
			else if (symbol.EndsWith(".AX"))
			{
				quote.Symbol = symbol.Substring(0, symbol.Length - 3);
				quote.Exchange = Exchange.ASX;
			}
			else if (symbol.EndsWith(".MA"))
			{
				quote.Symbol = symbol.Substring(0, symbol.Length - 3);
				quote.Exchange = Exchange.Madrid;
			}
			else if (symbol.EndsWith(".PK"))
			{
				quote.Symbol = symbol.Substring(0, symbol.Length - 3);
				quote.Exchange = Exchange.PinkSheets;
			}
			else if (symbol.EndsWith(".OB"))
			{
				quote.Symbol = symbol.Substring(0, symbol.Length - 3);
				quote.Exchange = Exchange.OTC;
			}
			else
			{
				quote.Symbol = symbol;
				// Yahoo does not tag NASDAQ symbols with an extension
				quote.Exchange = Exchange.NASDAQ;
			}
		}
	}
}
