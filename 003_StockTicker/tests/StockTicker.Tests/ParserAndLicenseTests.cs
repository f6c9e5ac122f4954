/*
 * Checks the two quote parsers, the update-file parser and license key handling on fixed input,
 * with no network. Each quote parser gets a reply text and the stock list that was asked for, and
 * its quotes are compared by position with that list.
 */
using System.Collections.Generic;
using StockTicker.Components.Notification;
using StockTicker.Components.QuoteRetriever;
using StockTicker.Components.Updater;
using StockTicker.Utility;
using Xunit;

public class ParserAndLicenseTests
{
    [Fact]
    public void YahooParserReadsQuotesExchangesAndUnknownSymbols()
    {
        // The note given to a Stock must come through unchanged on its quote.
        var stocks = new List<Stock> { new Stock("MSFT", Exchange.NASDAQ, "mine"), new Stock("L", Exchange.TSX), new Stock("XYZ", Exchange.NASDAQ) };
        // The second row's quoted name has a comma inside it and must not be split. The suffixes
        // map back: L.TO to L on TSX, PINK.PK to PinkSheets and OTCB.OB to OTC.
        string data = "\"Microsoft Corporation\",\"MSFT\",415.25,21034500,+2.75,\"+0.67%\"\n" +
                      "\"Loblaw Companies,Limited\",\"L.TO\",142.82,3120400,-0.07,\"-0.05%\"\n" +
                      "\"XYZ\",\"XYZ\",0.00,N/A,N/A,\"N/A\"\n" +
                      "\"Pink Co\",\"PINK.PK\",0.12,1000,+0.01,\"+9.09%\"\n\"Otc Co\",\"OTCB.OB\",1.50,2000,-0.10,\"-6.25%\"\n";
        // The PINK stock, added last, has a note that its quote must keep.
        stocks.Add(new Stock("PINK", Exchange.PinkSheets, "pink note"));

        List<Quote> quotes = new YahooQuoteParser().ParseQuotes(data, stocks);

        // There are five quotes for four stocks: the OTCB row has no Stock in the list but still
        // yields a quote.
        Assert.Equal(5, quotes.Count);
        Assert.Equal(new object[] { "PINK", Exchange.PinkSheets, "pink note", "OTCB", Exchange.OTC },
                     new object[] { quotes[3].Symbol, quotes[3].Exchange, quotes[3].Note, quotes[4].Symbol, quotes[4].Exchange });
        // "+2.75" and "+0.67%" are read as 2.75 and 0.67, and the volume as a long.
        Assert.Equal(new object[] { "MSFT", Exchange.NASDAQ, "Microsoft Corporation", 415.25, 21034500L, 2.75, 0.67, QuoteStatus.Ok, "mine" },
                     new object[] { quotes[0].Symbol, quotes[0].Exchange, quotes[0].Name, quotes[0].Price, quotes[0].Volume, quotes[0].Change, quotes[0].PercentChange, quotes[0].Status, quotes[0].Note });
        Assert.Equal(new object[] { "L", Exchange.TSX, "Loblaw Companies,Limited", -0.07 },
                     new object[] { quotes[1].Symbol, quotes[1].Exchange, quotes[1].Name, quotes[1].Change });
        // The XYZ row of 0.00 and N/A fields is read as BadSymbol.
        Assert.Equal(QuoteStatus.BadSymbol, quotes[2].Status);
    }

    [Fact]
    public void MsnParserReadsQuotesInRequestOrderAndCommentsAsBadSymbols()
    {
        // There are eight stocks, one for each XML entry or comment, in the order the quotes must
        // come back.
        var stocks = new List<Stock> { new Stock("RY", Exchange.TSX), new Stock("XYZ", Exchange.NASDAQ), new Stock("MSFT", Exchange.NASDAQ),
                                       new Stock("SAP", Exchange.Frankfurt), new Stock("VOD", Exchange.London), new Stock("BHP", Exchange.ASX),
                                       new Stock("SAN", Exchange.Madrid), new Stock("ALO", Exchange.TSX) };
        // The symbols carry exchange prefixes CA:, FRA:, LON:, AX: and MCE:. The XML comment about
        // an unexpected symbol stands where XYZ's entry would be.
        string data = "<?xml version=\"1.0\" encoding=\"utf-8\" ?>\n<Root>\n" +
                      "<Symbol Symbol=\"CA:RY\" Price=\"142.31\" Change=\"-0.44\" Name=\"Royal Bank of Canada\" TodayVolume=\"3,120,400\" Pullback=\"-0.31%\"><Related></Related></Symbol>\n" +
                      "<!-- Exchange missing - symbol: XYZ data: Unexpected Symbol: XYZ -->\n" +
                      "<Symbol Symbol=\"MSFT\" Price=\"418.66\" Change=\"0\" Name=\"Microsoft Corporation\" TodayVolume=\"21,034,500\" Pullback=\"+0.00%\"><Related></Related></Symbol>\n" +
                      "<Symbol Symbol=\"FRA:SAP\" Price=\"201.10\" Change=\"+1.00\" TodayVolume=\"DNA\" Pullback=\"N/A\"><Related></Related></Symbol>\n" +
                      "<Symbol Symbol=\"LON:VOD\" Price=\"0.71\" Change=\"0\" Pullback=\"+0.00%\"><Related></Related></Symbol>\n" +
                      "<Symbol Symbol=\"AX:BHP\" Price=\"45.20\" Change=\"0\" Pullback=\"+0.00%\"><Related></Related></Symbol>\n" +
                      "<Symbol Symbol=\"MCE:SAN\" Price=\"4.10\" Change=\"0\" Pullback=\"+0.00%\"><Related></Related></Symbol>\n" +
                      "<Symbol Symbol=\"CA:ALO\" Price=\"\" Change=\"0\" TodayVolume=\"\" Pullback=\"N/A\"><Related></Related></Symbol>\n" +
                      "</Root>";

        List<Quote> quotes = new MSNQuoteParser(new Notifier()).ParseQuotes(data, stocks);

        Assert.Equal(8, quotes.Count);
        // TodayVolume "3,120,400" becomes 3120400, and Pullback "-0.31%" becomes -0.31.
        Assert.Equal(new object[] { "RY", Exchange.TSX, 142.31, -0.44, 3120400L, -0.31, QuoteStatus.Ok },
                     new object[] { quotes[0].Symbol, quotes[0].Exchange, quotes[0].Price, quotes[0].Change, quotes[0].Volume, quotes[0].PercentChange, quotes[0].Status });
        Assert.Equal(new object[] { "XYZ", QuoteStatus.BadSymbol }, new object[] { quotes[1].Symbol, quotes[1].Status });
        // SAP, with TodayVolume DNA and Pullback N/A, gets a null volume and a percent change of
        // 0.0. BHP and SAN come back as BadExchange, and ALO, with an empty price, as BadSymbol.
        Assert.Equal(new object[] { "SAP", 201.10, null, 0.0, "VOD", "BHP", QuoteStatus.BadExchange, "SAN", QuoteStatus.BadExchange, "ALO", QuoteStatus.BadSymbol },
                     new object[] { quotes[3].Symbol, quotes[3].Price, quotes[3].Volume, quotes[3].PercentChange, quotes[4].Symbol,
                                    quotes[5].Symbol, quotes[5].Status, quotes[6].Symbol, quotes[6].Status, quotes[7].Symbol, quotes[7].Status });
        // A Change of "0" is read as 0.0 with status Ok.
        Assert.Equal(new object[] { "MSFT", 0.0, QuoteStatus.Ok }, new object[] { quotes[2].Symbol, quotes[2].Change, quotes[2].Status });
    }

    [Fact]
    public void UpdateFileParserReadsEveryUpdate()
    {
        // An UpdateFile with no child elements (C) is left out, while A and B are kept in document
        // order.
        Assert.Equal(new[] { "A", "B" }, new UpdateFileParser("<UpdateFiles><UpdateFile ProductName=\"A\"><ProductVersion>1.0</ProductVersion></UpdateFile>" +
            "<UpdateFile ProductName=\"B\"><ProductVersion>2.0</ProductVersion></UpdateFile><UpdateFile ProductName=\"C\"/></UpdateFiles>").Parse().ConvertAll(u => u.ProductName));

        string data = "<UpdateFiles>\n" +
                      "  <UpdateFile ProductName=\"StockTicker\">\n    <ChangesURL>http://x.example/changes</ChangesURL>\n" +
                      "    <ProductVersion>1.2.4.0</ProductVersion>\n    <DownloadURL>http://x.example/setup.exe</DownloadURL>\n  </UpdateFile>\n" +
                      "  <UpdateFile ProductName=\"Other\">\n    <ChangesURL>c</ChangesURL>\n    <ProductVersion>2.0</ProductVersion>\n    <DownloadURL>d</DownloadURL>\n  </UpdateFile>\n" +
                      "</UpdateFiles>\n";

        List<UpdateDescription> updates = new UpdateFileParser(data).Parse();

        Assert.Equal(2, updates.Count);
        Assert.Equal(new object[] { "StockTicker", new System.Version(1, 2, 4, 0), "http://x.example/setup.exe", "http://x.example/changes" },
                     new object[] { updates[0].ProductName, updates[0].ProductVersion, updates[0].DownloadURL, updates[0].ChangesUrl });
        Assert.Equal("Other", updates[1].ProductName);
        // A root other than UpdateFiles yields an empty list, not an exception.
        Assert.Empty(new UpdateFileParser("<NotUpdates/>").Parse());
    }

    [Fact]
    public void MadeUpLicenseKeysAreRefusedAndTheEvaluationLimitStays()
    {
        TestSetup.LoadProductInfo();
        string code = ProductInfo.GetProductCode();
        // A dashed made-up key and a made-up Base64 value must both be refused against the product
        // code.
        Assert.False(LicenseKey.IsValidLicenseKey(code, "ABCD-EFGH-IJKL", "Jane Doe"));
        Assert.False(LicenseKey.IsValidLicenseKey(code, System.Convert.ToBase64String(new byte[256]), "Jane Doe"));

        // Saving a refused key still leaves the user unlicensed, so the symbol limit stays at the
        // evaluation value, 5.
        LicenseKey.SaveLicenseKey("ABCD-EFGH-IJKL", "Jane Doe");
        Assert.False(LicenseKey.IsUserLicensed());
        Assert.Equal(5, ProductInfo.GetMaxNumberOfSymbols());
    }
}
