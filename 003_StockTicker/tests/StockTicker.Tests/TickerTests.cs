/*
 * Tests that drive the ticker through its settings and its quote formatter. The first and last
 * tests build the components over a fresh settings file and a test proxy, then reach the
 * controller's private window to check its items, colours and scrolling. The middle test calls
 * QuoteFormatter directly with hand-made quotes. Quotes reach the window through the message loop,
 * so the retrieval test pumps that loop until items appear.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using StockTicker.Components;
using StockTicker.Components.QuoteRetriever;
using StockTicker.UI;
using StockTicker.Utility;
using Xunit;

public class TickerTests
{
    [Fact]
    public void TickerShowsTheRetrievedQuotesInTheSavedFormat()
    {
        // Each test gets its own settings file name, so no format or colour saved by another test
        // leaks in.
        Settings settings = TestSetup.NewSettings();
        // Saved before the controller is made, so the window has this format from its start.
        settings.Set(TickerWindow.QuoteFormatSetting, QuoteFormatter.Symbol + QuoteFormatter.Price + QuoteFormatter.Direction);
        // The proxy answers every request with two CSV rows: a full MSFT quote, and an XYZ row of
        // zeros and N/A that must come out as an error.
        using (var proxy = new TestProxy(request =>
            "\"Microsoft Corporation\",\"MSFT\",415.25,21034500,+2.75,\"+0.67%\"\n\"XYZ\",\"XYZ\",0.00,N/A,N/A,\"N/A\"\n"))
        using (ComponentManager components = TestSetup.CreateComponents(settings, proxy, new Stock("MSFT", Exchange.NASDAQ), new Stock("XYZ", Exchange.NASDAQ)))
        using (var ticker = new TickerWindowController(settings, components))
        {
            TickerWindow window = TestSetup.WindowOf(ticker);
            components.Get<QuoteRetriever>().Start();
            // Once started, retrieval's results reach the window through the message loop; the
            // wait ends as soon as any item is shown, or after 20 seconds.
            TestSetup.PumpUntil(() => window.Items.Count > 0, 20);

            List<TickerSymbol> items = window.Items;
            // MSFT yields three items for the three tokens, and the direction item has no text;
            // XYZ yields one error item naming the symbol and exchange in place of its tokens.
            Assert.Equal(new[] { "MSFT", "415.25", "", "BAD SYMBOL: XYZ on NASDAQ" }, items.ConvertAll(i => i.Text).ToArray());
            // Only the direction item carries the +2.75 move as Up; the symbol and price items
            // stay NoChange.
            Assert.Equal(new[] { TickType.NoChange, TickType.NoChange, TickType.Up, TickType.Error }, items.ConvertAll(i => i.TickType).ToArray());
        }
    }

    [Fact]
    public void FormatWalksTheTokensAndRefusesOthers()
    {
        var quote = new Quote { Symbol = "RY", Name = "Royal Bank", Price = 142.5, Change = -0.5, PercentChange = -0.35, Status = QuoteStatus.Ok };
        List<TickerSymbol> items = new QuoteFormatter(QuoteFormatter.CompanyName + QuoteFormatter.PercentChange).Format(quote);
        Assert.Equal(new[] { "Royal Bank", "-0.35%" }, items.ConvertAll(i => i.Text).ToArray());
        Assert.Equal(TickType.Down, items[1].TickType);
        Assert.Same(quote, items[0].Quote);
        // With no format given, the formatter uses its default, which must make six items for a
        // good quote.
        Assert.Equal(6, new QuoteFormatter().Format(quote).Count);
        var small = new Quote { Price = 0.000005, Volume = 3000000000L };
        // A tiny price must be written as a plain decimal rather than in exponent form, and a
        // volume past the int range gets group separators.
        Assert.Equal(new[] { (0.000005m).ToString(), "3,000,000,000" },
                     new QuoteFormatter(QuoteFormatter.Price + QuoteFormatter.Volume).Format(small).ConvertAll(i => i.Text).ToArray());
        // An unknown token after a known one, and text with no token at all, are both refused when
        // the formatter is made, not when it formats.
        Assert.Throws<ArgumentOutOfRangeException>(() => new QuoteFormatter("$symbol$bogus"));
        Assert.Throws<ArgumentOutOfRangeException>(() => new QuoteFormatter("symbol"));
    }

    [Fact]
    public void SavedSettingsReachTheWindowAndPausedStopsTheScroll()
    {
        Settings settings = TestSetup.NewSettings();
        using (var proxy = new TestProxy(request => string.Empty))
        using (ComponentManager components = TestSetup.CreateComponents(settings, proxy))
        using (var ticker = new TickerWindowController(settings, components))
        {
            TickerWindow window = TestSetup.WindowOf(ticker);
            settings.Set(TickerWindow.ForegroundColorSetting, Color.Cyan.ToArgb());
            settings.Set(TickerWindow.ErrorColorSetting, Color.Orange.ToArgb());
            settings.Set(TickerWindow.OpacitySetting, 50);
            settings.Set(TickerWindow.FontSizeSetting, 20);
            settings.Set(TickerWindow.ScrollSpeedSetting, 8);
            // Each Set takes effect on the open window: an opacity of 50 reads back as 0.5, within
            // two decimal places.
            Assert.Equal(0.5, window.Opacity, 2);
            Assert.Equal(20, window.Font.Size);
            Assert.Equal(8, window.ScrollSpeed);
            Assert.Equal(Color.Cyan.ToArgb(), window.GetColor(TickType.NoChange).ToArgb());
            Assert.Equal(Color.Orange.ToArgb(), window.GetColor(TickType.Error).ToArgb());
            // Up and Down were never set here and read back as green and red.
            Assert.Equal(Color.Green, window.GetColor(TickType.Up));
            Assert.Equal(Color.Red, window.GetColor(TickType.Down));

            window.Items = new List<TickerSymbol> { new TickerSymbol("MSFT") };
            float start = window.ScrollOffset;
            window.ScrollStep();
            // With ScrollSpeed 8, one step lowers the offset by 4.
            Assert.Equal(start - 4, window.ScrollOffset);
            // Pausing through the setting stops the next step, and the offset stays where it was.
            settings.Set(TickerWindow.PausedSetting, true);
            window.ScrollStep();
            Assert.Equal(start - 4, window.ScrollOffset);
            settings.Set(TickerWindow.PausedSetting, false);
            // BeginOperation also holds the scroll, even with the pause cleared.
            window.BeginOperation();
            window.ScrollStep();
            Assert.Equal(start - 4, window.ScrollOffset);
        }
    }
}
