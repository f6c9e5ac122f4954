using System;
using System.IO;
using System.Net;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using StockTicker.Components;
using StockTicker.Components.Notification;
using StockTicker.Components.Portfolios;
using StockTicker.Components.QuoteRetriever;
using StockTicker.UI;
using StockTicker.Utility;

// The tests share the web proxy setting and make windows: one at a time.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

/// <summary>
/// Loads the product's ProductInfo.dat, as StockTickerApp does at its start.
/// </summary>
internal static class TestSetup
{
    private static bool loaded;

    public static void LoadProductInfo()
    {
        if (loaded)
            return;
        ProductInfo.LoadProductInfo(Path.Combine(Path.GetDirectoryName(typeof(TestSetup).Assembly.Location), "ProductInfo.dat"));
        loaded = true;
    }

    public static Settings NewSettings()
    {
        return new Settings(NewFileName());
    }

    public static string NewFileName()
    {
        LoadProductInfo();
        return "Test-" + Guid.NewGuid().ToString("N") + ".dat";
    }

    /// <summary>
    /// The components Program.cs makes before the windows, with the given stocks in the active
    /// portfolio and web requests going through the proxy; the quote retriever is not started.
    /// </summary>
    public static ComponentManager CreateComponents(Settings settings, TestProxy proxy, params Stock[] stocks)
    {
        proxy.Use();
        settings.Set(QuoteRetriever.QuoteSourceSetting, (int)QuoteRetriever.QuoteSource.Yahoo);
        settings.Set(QuoteRetriever.RefreshEveryNumberSetting, 1);
        settings.Set(QuoteRetriever.RefreshEveryPeriodSetting, (int)QuoteRetriever.Periods.Seconds);
        var components = new ComponentManager(settings);
        components.Create<Notifier>();
        components.Create<PortfolioManager>(settings, components.Get<Notifier>()).GetActive().Stocks.AddRange(stocks);
        components.Create<QuoteRetriever>(settings, components);
        return components;
    }

    /// <summary>
    /// Runs the message loop until the condition holds or the seconds have passed.
    /// </summary>
    public static void PumpUntil(Func<bool> condition, int seconds)
    {
        DateTime deadline = DateTime.Now.AddSeconds(seconds);
        while (!condition() && DateTime.Now < deadline)
        {
            Application.DoEvents();
            Thread.Sleep(20);
        }
    }

    private const BindingFlags Private = BindingFlags.NonPublic | BindingFlags.Instance;

    /// <summary>
    /// The window a controller owns.
    /// </summary>
    public static T WindowOf<T>(WindowController<T> controller) where T : Form
    {
        return (T)typeof(WindowController<T>).GetProperty("window", Private).GetValue(controller);
    }

    /// <summary>
    /// A private field of a window or component, such as one of its controls.
    /// </summary>
    public static object Member(object owner, string name)
    {
        return owner.GetType().GetField(name, Private).GetValue(owner);
    }
}
