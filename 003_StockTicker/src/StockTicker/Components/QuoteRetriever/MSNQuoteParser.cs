using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Xml;
using NLog;
using StockTicker.Components.Notification;
using StockTicker.Utility;

namespace StockTicker.Components.QuoteRetriever
{
    /// <summary>
    /// Reads the MSN XML reply. Each Symbol element or comment is matched by position to the stocks
    /// list, so the reply must list the securities in request order.
    /// </summary>
    public class MSNQuoteParser : IQuoteParser
    {
        private readonly INotifier _notifier;

        public MSNQuoteParser(INotifier notifier)
        {
            _notifier = notifier;
        }

        private static Logger Logger = LogManager.GetCurrentClassLogger();

        private bool _unexpectedDataReceived;

        public List<Quote> ParseQuotes(string data, List<Stock> stocks)
        {
            List<Quote> quotes = new List<Quote>();

            if (data == null)
                throw new ArgumentNullException("The quote data can not be null");

            if (stocks == null)
                throw new ArgumentNullException("The stocks list can not be null. This is a fatal bug.");

            if (data == string.Empty)
                return quotes;

            try
            {
                // On any failure, the quotes parsed before the error are kept.
                ParseDownloadedQuote(data, stocks, quotes);
            }
            catch (Exception e)
            {
                Logger.ErrorException("Error parsing quote. Received: " + data + ".\n", e);

                // Only the first failure per parser instance raises a notification. Later failures
                // are only logged.
                if (!_unexpectedDataReceived)
                {
                    _unexpectedDataReceived = true;
                    _notifier.FireNotification(this, "Unexpected data received");
                }
            }

            // If all securities are invalid the data is empty, so generate fake quotes
            if (quotes.Count == 0 && stocks.Count > 0)
            {
                // Only reached when nothing at all was parsed. Every stock is then marked
                // BadSymbol, with no price data.
                Quote quote;
                foreach (Stock stock in stocks)
                {
                    quote = new Quote();
                    quote.Status = QuoteStatus.BadSymbol;
                    quote.Symbol = stock.Symbol.ToUpper();
                    quotes.Add(quote);
                }
            }

            return quotes;
        }

        private void ParseDownloadedQuote(string data, List<Stock> stocks, List<Quote> quotes)
        {
            using (StringReader stringReader = new StringReader(data))
            {
                using (XmlTextReader xmlReader = new XmlTextReader(stringReader))
                {
                    // DTDs are ignored and nothing external is resolved.
                    xmlReader.DtdProcessing = DtdProcessing.Ignore;
                    xmlReader.XmlResolver = null;

                    //<?xml version="1.0" encoding="utf-8" ?>
                    //<Root>
                    //	<Symbol Symbol="CA:ALO&#x0A;" Price="" Change="0" AfterHours="" AfterHoursUp="" DateEOD="" TodayVolume="" YesterdayVolume="" MorningNews="" MorningViews="" AfternoonNews="" AfternoonViews="" MorningNewsID="" AfternoonNewsID="" Pullback="N/A">
                    //		<Related></Related>
                    //	</Symbol>
                    //	<!-- Exchange missing - symbol: LON:KM.L data: Unexpected Symbol: LON:KM&#x0A;-->
                    //  <Symbol Symbol="CA:ADS-J&#x0A;" Price="8.35" Change="+0.08" AfterHours="" AfterHoursUp="" DateEOD="1:51 PM  Friday" TodayVolume="DNA" YesterdayVolume="Volume Not Available" MorningNews="LGL" MorningViews="98,376social views this quarter" AfternoonNews="" AfternoonViews="" MorningNewsID="" AfternoonNewsID="" Pullback="+0.96%">
                    //    <Related></Related>
                    //  </Symbol>
                    //  <!-- Exchange missing - symbol: CA:ADS-J&#x0A; data: Unexpected Symbol: CA:ADS-J&#x0A;-->
                    //</Root>

                    // Read XML declaration
                    xmlReader.Read();
                    // The reply must start with an XML declaration. Otherwise this throws, and
                    // ParseQuotes catches it.
                    if (xmlReader.NodeType != XmlNodeType.XmlDeclaration)
                        throw new XmlException();

                    // Read root element
                    xmlReader.Read();

                    // Starts at -1 so that the first entry maps to stocks[0]. More entries than
                    // stocks makes the index throw, which ParseQuotes catches.
                    int symbolNumber = -1;

                    while (xmlReader.Read())
                    {
                        Quote quote = new Quote();

                        if (xmlReader.NodeType == XmlNodeType.Element && xmlReader.Name == "Symbol")
                        {
                            symbolNumber++;

                            // The exchange is taken from the requested stock, not from the prefix
                            // in the reply.
                            SetQuoteExchangeSymbol(quote, xmlReader.GetAttribute("Symbol"), stocks[symbolNumber].Exchange);

                            // An invalid symbol comes back with an empty price; a bad exchange
                            // keeps its own status.
                            if (!double.TryParse(xmlReader.GetAttribute("Price"), NumberStyles.Float, CultureInfo.InvariantCulture, out quote.Price)
                                && quote.Status != QuoteStatus.BadExchange)
                            {
                                quote.Status = QuoteStatus.BadSymbol;
                            }
                            string changeStr = xmlReader.GetAttribute("Change");
                            // A change of "0" comes without a sign, so it is set directly.
                            if (changeStr.Equals("0"))
                            {
                                quote.Change = 0;
                            }
                            else
                            {
                                quote.Change = double.Parse(changeStr, CultureInfo.InvariantCulture);
                            }

                            // Name data may not always be returned
                            string name = xmlReader.GetAttribute("Name");
                            if (name != null)
                            {
                                quote.Name = name;
                            }

                            // Volume data may not always be returned
                            string volume = xmlReader.GetAttribute("TodayVolume");
                            if (volume != null)
                            {
                                // Thousands separators are removed: "98,376" becomes 98376.
                                // Non-numeric text such as "DNA" leaves the volume unknown.
                                long todayVolume;
                                if (long.TryParse(volume.Replace(",", String.Empty), NumberStyles.Integer, CultureInfo.InvariantCulture, out todayVolume))
                                {
                                    quote.Volume = todayVolume;
                                }
                            }

                            string change = xmlReader.GetAttribute("Pullback");
                            // Drops the trailing percent sign: "+0.96%" becomes 0.96. "N/A" leaves 0.
                            change = change.Substring(0, change.Length - 1);
                            double.TryParse(change, NumberStyles.Float, CultureInfo.InvariantCulture, out quote.PercentChange);
                        }
                        else if (xmlReader.NodeType == XmlNodeType.Comment)
                        {
                            // Bad stocks are returned with comments

                            // Example of a comment: 
                            // <!-- Exchange missing - symbol: LON:KM.L data: Unexpected Symbol: LON:KM&#x0A;-->

                            symbolNumber++;

                            // The symbol follows the last "Symbol: " in the comment.
                            int symbolIndex = xmlReader.Value.LastIndexOf("Symbol: ");

                            if (symbolIndex != -1)
                            {
                                symbolIndex += "Symbol: ".Length;
                                string symbol = xmlReader.Value.Substring(symbolIndex, xmlReader.Value.Length - symbolIndex).Trim();
                                SetQuoteExchangeSymbol(quote, symbol, stocks[symbolNumber].Exchange);

                                // If the exchange is bad then Status should already be set.
                                // Otherwise assume it is the symbol that is bad
                                if (quote.Status != QuoteStatus.BadExchange)
                                {
                                    quote.Status = QuoteStatus.BadSymbol;
                                }
                            }
                            else
                            {
                                throw new XmlException("Failed to parse comment in quote data: " + xmlReader.Value);
                            }
                        }
                        else
                        {
                            // Any other node type can be ignored
                            continue;
                        }

                        // The note is copied from the stock at the same position.
                        quote.Note = stocks[symbolNumber].Note;
                        quotes.Add(quote);
                    }
                }
            }
        }

        /// <summary>
        /// Strips a known exchange prefix from the reply symbol. A symbol with an unrecognised
        /// prefix is kept whole.
        /// </summary>
        private void SetQuoteExchangeSymbol(Quote quote, string inSymbol, Exchange exchange)
        {
            if (inSymbol.StartsWith("CA:"))
            {
                quote.Symbol = inSymbol.Remove(0, 3);
            }
            else if (inSymbol.StartsWith("FRA:"))
            {
                quote.Symbol = inSymbol.Remove(0, 4);
            }
            else if (inSymbol.StartsWith("LON:"))
            {
                quote.Symbol = inSymbol.Remove(0, 4);
            }
            else if (inSymbol.StartsWith("AX:"))
            {
                // Bad exchange code determined by comparing our data with MSN Finance
                quote.Symbol = inSymbol.Remove(0, 3);
                // AX and MCE replies are marked BadExchange, and the comment branch keeps that
                // status instead of setting BadSymbol.
                quote.Status = QuoteStatus.BadExchange;
            }
            else if (inSymbol.StartsWith("MCE:"))
            {
                // Bad exchange code determined by comparing our data with MSN Finance
                quote.Symbol = inSymbol.Remove(0, 4);
                quote.Status = QuoteStatus.BadExchange;
            }
            else
            {
                quote.Symbol = inSymbol;
            }

            quote.Exchange = exchange;
        }
    }
}
