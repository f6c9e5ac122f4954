using System;
using StockTicker.Components.Notification;
using StockTicker.Components.Portfolios;
using StockTicker.Components.QuoteRetriever;
using StockTicker.UI;
using StockTicker.Utility;
using Xunit;

public class SettingsAndPortfolioTests
{
    [Fact]
    public void SettingsSurviveSaveAndLoad()
    {
        string file = TestSetup.NewFileName();
        Settings settings = new Settings(file);
        settings.Set("Window:Left", 120);
        settings.Set("Window:Visible", true);
        settings.Set(TickerWindow.QuoteFormatSetting, "$symbol$price");
        settings.SaveToFile();

        Settings loaded = new Settings(file);
        Assert.True(loaded.LoadFromFile());
        Assert.False(loaded.FirstRun);
        Assert.Equal(120, loaded.Get<int>("Window:Left"));
        Assert.True(loaded.Get<bool>("Window:Visible"));
        Assert.Equal("$symbol$price", loaded.Get<string>(TickerWindow.QuoteFormatSetting));
    }

    [Fact]
    public void EveryKeyOfTheProgramCanBeSavedButAKeyWithoutColonCannot()
    {
        Settings settings = TestSetup.NewSettings();
        foreach (string key in new[] {
            TickerWindow.PausedSetting, TickerWindow.LockedSetting, TickerWindow.FontSetting, TickerWindow.FontSizeSetting,
            TickerWindow.ScrollSpeedSetting, TickerWindow.AlwaysOnTopSetting, TickerWindow.ForegroundColorSetting,
            TickerWindow.BackgroundColorSetting, TickerWindow.ErrorColorSetting, TickerWindow.OpacitySetting,
            TickerWindow.QuoteFormatSetting, TickerWindow.AntialiasSetting, PortfolioView.ColumnsString,
            PortfolioView.ErrorColorSetting, PortfolioView.AlwaysOnTopSetting, PortfolioView.FontSetting,
            QuoteRetriever.RefreshEveryNumberSetting, QuoteRetriever.RefreshEveryPeriodSetting,
            QuoteRetriever.QuoteSourceSetting, SettingsListener.StartWhenWindowsStartsSetting })
        {
            settings.Set(key, "1");
        }
        settings.SaveToFile();

        settings.Set("NoElement", "1");
        Assert.Throws<ArgumentException>(() => settings.SaveToFile());
    }

    [Fact]
    public void PortfoliosSurviveSaveAndLoad()
    {
        Settings settings = TestSetup.NewSettings();
        PortfolioManager manager = new PortfolioManager(settings, new Notifier());
        Portfolio first = new Portfolio("Tech");
        first.Stocks.Add(new Stock("MSFT", Exchange.NASDAQ, 10, 25.5, 9.99, "core"));
        Portfolio second = new Portfolio("Canada");
        second.Stocks.Add(new Stock("RY", Exchange.TSX));
        manager.SetPortfolios(new PortfolioList { first, second }, second);
        manager.Save();

        PortfolioManager loaded = new PortfolioManager(settings, new Notifier());
        loaded.Load();
        Assert.Equal(2, loaded.GetCount());
        Assert.Equal("Canada", loaded.GetActive().Name);
        Stock msft = loaded.GetAt(0).Stocks[0];
        Assert.Equal(new object[] { "MSFT", Exchange.NASDAQ, 10, 25.5, 9.99, "core" },
                     new object[] { msft.Symbol, msft.Exchange, msft.NumberOfShares, msft.PurchasePrice, msft.Commision, msft.Note });
        Assert.Equal(Exchange.TSX, loaded.GetAt(1).Stocks[0].Exchange);
    }
}
