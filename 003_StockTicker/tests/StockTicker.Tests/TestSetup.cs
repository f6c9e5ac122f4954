using System;
using System.IO;
using StockTicker.Utility;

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
}
