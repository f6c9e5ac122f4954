/*
 * Turns raw downloaded quote text into Quote objects, given the list of stocks that were
 * requested.
 */
using System;
using System.Collections.Generic;
using StockTicker.Utility;

namespace StockTicker.Components.QuoteRetriever
{
    internal interface IQuoteParser
    {
        List<Quote> ParseQuotes(String data, List<Stock> stocksRequested);
    }
}
