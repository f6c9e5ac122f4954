/*
 * Checks that Settings and PortfolioManager survive a save and a load into new objects, and that
 * the portfolio management window applies its edits only on OK. Portfolios are saved under a
 * culture with a decimal comma and loaded under another. The window is driven by clicking its
 * private buttons and editing its grid as a user would.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using StockTicker.Controls;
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
        // Loading from a new file name returns true and marks the run as the first.
        Assert.True(settings.LoadFromFile());
        Assert.True(settings.FirstRun);
        settings.Set("Window:Left", 120);
        settings.Set("Window:Visible", true);
        settings.Set(TickerWindow.QuoteFormatSetting, "$symbol$price");
        settings.SaveToFile();

        Settings loaded = new Settings(file);
        Assert.True(loaded.LoadFromFile());
        // After a saved file is loaded, FirstRun is false and the int, bool and string values come
        // back with their types.
        Assert.False(loaded.FirstRun);
        Assert.Equal(120, loaded.Get<int>("Window:Left"));
        Assert.True(loaded.Get<bool>("Window:Visible"));
        Assert.Equal("$symbol$price", loaded.Get<string>(TickerWindow.QuoteFormatSetting));
    }

    [Fact]
    public void EveryKeyOfTheProgramCanBeSavedButAKeyWithoutColonCannot()
    {
        Settings settings = TestSetup.NewSettings();
        // Each setting key the program defines is set to "1", and all of them must save. Every one
        // of these keys contains a colon.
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

        // A key without a colon makes SaveToFile throw ArgumentException.
        settings.Set("NoElement", "1");
        Assert.Throws<ArgumentException>(() => settings.SaveToFile());
    }

    [Fact]
    public void PortfoliosSurviveSaveAndLoad()
    {
        Settings settings = TestSetup.NewSettings();
        PortfolioManager manager = new PortfolioManager(settings, new Notifier());
        Portfolio first = new Portfolio("Tech");
        // The stock has 10 shares, purchase price 25.5, commission 9.99 and note "core", as the
        // check after loading shows.
        first.Stocks.Add(new Stock("MSFT", Exchange.NASDAQ, 10, 25.5, 9.99, "core"));
        Portfolio second = new Portfolio("Canada");
        second.Stocks.Add(new Stock("RY", Exchange.TSX));
        // second is made active, and that choice must survive the reload.
        manager.SetPortfolios(new PortfolioList { first, second }, second);
        // Saved under a culture with a decimal comma, loaded under another.
        System.Globalization.CultureInfo culture = System.Threading.Thread.CurrentThread.CurrentCulture;
        // Under de-DE, 25.5 is written as 25,5. The load runs under the restored culture and must
        // still give 25.5 and 9.99.
        System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
        try
        {
            manager.Save();
        }
        finally
        {
            // The culture is restored in finally, so a failing save does not leave later tests
            // running under de-DE.
            System.Threading.Thread.CurrentThread.CurrentCulture = culture;
        }

        PortfolioManager loaded = new PortfolioManager(settings, new Notifier());
        loaded.Load();
        Assert.Equal(2, loaded.GetCount());
        Assert.Equal("Canada", loaded.GetActive().Name);
        Stock msft = loaded.GetAt(0).Stocks[0];
        Assert.Equal(new object[] { "MSFT", Exchange.NASDAQ, 10, 25.5, 9.99, "core" },
                     new object[] { msft.Symbol, msft.Exchange, msft.NumberOfShares, msft.PurchasePrice, msft.Commision, msft.Note });
        Assert.Equal(Exchange.TSX, loaded.GetAt(1).Stocks[0].Exchange);
    }

    [Fact]
    public void PortfolioManagementWindowSavesANewTabAndAnEmptiedCellOnOk()
    {
        Settings settings = TestSetup.NewSettings();
        PortfolioManager manager = new PortfolioManager(settings, new Notifier());
        // The default active portfolio gets one MSFT stock of 10 shares before the window opens.
        manager.GetActive().Stocks.Add(new Stock("MSFT", Exchange.TSX, 10, 25.5, 0, ""));
        using (var controller = new PortfolioManagementWindowController(manager, settings))
        {
            controller.Visible = true;
            PortfolioManagementWindow window = TestSetup.WindowOf(controller);
            Application.DoEvents();

            // The stock's shares are emptied in the grid, as a user does.
            StocksDataGrid grid = FindAll<StocksDataGrid>(window).First();
            // Column 2 of row 0 is the shares cell. Making it current must open it for editing,
            // and emptying it must give NumberOfShares 0 once OK is pressed.
            grid.CurrentCell = grid[2, 0];
            Assert.True(grid.IsCurrentCellInEditMode);
            grid.EditingControl.Text = "";
            Assert.True(grid.EndEdit());
            // New then OK keeps a second portfolio, named "Portfolio", together with the emptied
            // cell.
            Press(window, "NewButton");
            Application.DoEvents();
            Press(window, "OKButton");

            // A name freed by a delete is not handed out while a later one is still in use.
            controller.Visible = true;
            // Two more tabs become Portfolio 2 and Portfolio 3. Deleting index 2 (Portfolio 2) and
            // adding again gives Portfolio 4, because Portfolio 3 is still in use.
            Press(window, "NewButton");
            Press(window, "NewButton");
            CustomTabControl tabs = FindAll<CustomTabControl>(window).First();
            tabs.RemoveTab(tabs.Tabs[2]);
            Press(window, "NewButton");
            Assert.Equal(new[] { "My First Portfolio", "Portfolio", "Portfolio 3", "Portfolio 4" }, tabs.Tabs.Select(tab => tab.Title));
            // Cancel throws away the tabs added since the window reopened.
            Press(window, "CancelButton");
        }
        // Only the two portfolios saved by the first OK remain, and the second of them is empty.
        Assert.Equal(new[] { "My First Portfolio", "Portfolio" }, Enumerable.Range(0, manager.GetCount()).Select(i => manager.GetAt(i).Name));
        Stock msft = manager.GetAt(0).Stocks.Single();
        Assert.Equal(new object[] { "MSFT", Exchange.TSX, 0 }, new object[] { msft.Symbol, msft.Exchange, msft.NumberOfShares });
        Assert.Empty(manager.GetAt(1).Stocks);
    }

    private static void Press(Form window, string buttonName)
    {
        ((Button)TestSetup.Member(window, buttonName)).PerformClick();
    }

    /// <summary>
    /// Yields every control of type T at any depth, each one before its own children.
    /// </summary>
    private static System.Collections.Generic.IEnumerable<T> FindAll<T>(Control parent) where T : Control
    {
        foreach (Control child in parent.Controls)
        {
            if (child is T)
                yield return (T)child;
            foreach (T found in FindAll<T>(child))
                yield return found;
        }
    }
}
