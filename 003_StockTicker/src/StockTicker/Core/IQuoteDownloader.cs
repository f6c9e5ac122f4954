/*
 * Downloads raw quote data for the given stocks as one string, and opens a single quote in a web
 * browser.
 */
using System;
using System.Collections.Generic;
using StockTicker.Utility;

namespace StockTicker.Components.QuoteRetriever
{
    internal interface IQuoteDownloader
    {
        String DownloadQuotes(List<Stock> stocks);
        void OpenQuoteInWebBrowser(Quote quote);
    }
}
