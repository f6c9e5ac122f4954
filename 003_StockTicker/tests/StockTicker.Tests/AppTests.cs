using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using StockTicker;
using StockTicker.Components;
using StockTicker.Components.BugReporter;
using StockTicker.Components.IPCService;
using StockTicker.Components.Notification;
using StockTicker.Components.QuoteRetriever;
using StockTicker.UI;
using StockTicker.Utility;
using Xunit;

public class AppTests
{
    [Fact]
    public void ASecondStartExitsWhileTheFirstRuns()
    {
        TestSetup.LoadProductInfo();
        Assert.True(SingleInstance.Instance.EnsureOnlyOneInstance());
        try
        {
            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StockTickerApp.exe") + "\"") { UseShellExecute = false };
            using (Process second = Process.Start(start))
            {
                Assert.True(second.WaitForExit(30000));
                Assert.Equal(0, second.ExitCode);
            }
            Assert.False(File.Exists(Path.Combine(Storage.GetStoragePath(), Logging.LogFileName)));
        }
        finally
        {
            SingleInstance.Instance.Dispose();
        }
    }

    [Fact]
    public void CommandsOfASecondStartReachTheRunningInstance()
    {
        Settings settings = TestSetup.NewSettings();
        using (var proxy = new TestProxy(request => string.Empty))
        using (ComponentManager components = TestSetup.CreateComponents(settings, proxy))
        {
            PortfolioViewController portfolioView = components.Create<PortfolioViewController>(settings, components);
            IPCCommandManager.ComponentManager = components;
            components.Create<IPCService>(components);
            Assert.False(portfolioView.Visible);

            new ArgumentHandler(new[] { "/togglePortfolio" }).HandleArguments();
            TestSetup.PumpUntil(() => portfolioView.Visible, 10);
            Assert.True(portfolioView.Visible);
        }
    }

    [Fact]
    public void SessionEndSavesWindowVisibilityAndSettings()
    {
        string file = TestSetup.NewFileName();
        var settings = new Settings(file);
        using (var proxy = new TestProxy(request => string.Empty))
        {
            ComponentManager components = TestSetup.CreateComponents(settings, proxy);
            components.Create<TickerWindowController>(settings, components).Visible = true;
            components.Create<PortfolioViewController>(settings, components);
            Type program = typeof(ArgumentHandler).Assembly.GetType("StockTickerApp.Program");
            var flags = System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static;
            program.GetField("settings", flags).SetValue(null, settings);
            program.GetField("componentManager", flags).SetValue(null, components);
            program.GetField("settingsListener", flags).SetValue(null, new SettingsListener(settings));

            program.GetMethod("SystemEvents_SessionEnding", flags).Invoke(null, new object[] { null, null });
        }

        var saved = new Settings(file);
        Assert.True(saved.LoadFromFile());
        Assert.True(saved.Get<bool>("TickerWindow:Visible"));
        Assert.False(saved.Get<bool>("PortfolioView:Visible"));
        Assert.Equal((int)QuoteRetriever.QuoteSource.Yahoo, saved.Get<int>(QuoteRetriever.QuoteSourceSetting));
    }

    [Fact]
    public void BugReportsArePostedAndFailuresNoticed()
    {
        TestSetup.LoadProductInfo();
        using (var proxy = new TestProxy(request => "Thanks"))
        {
            proxy.Use();
            var notifier = new Notifier();
            string notice = null;
            notifier.Notify += (sender, e) => notice = e.Message;
            var manager = new BugReportManager(notifier, new Network());
            BugReportEventArgs sent = null;
            manager.OnSendBugReportCompleted += (sender, e) => sent = e;

            manager.SendBugReport(new BugReportData { EmailAddress = "jane@example.org", Description = "frozen" });
            TestSetup.PumpUntil(() => sent != null, 10);
            Assert.True(sent.Success);
            Assert.Equal("Thanks", sent.Message);
            Assert.Contains(proxy.Requests, r => r.StartsWith("POST " + ProductInfo.GetBugReportUrl() + "/?email=jane@example.org&") && r.Contains("description=frozen"));

            proxy.Dispose();
            sent = null;
            manager.SendBugReport(new BugReportData());
            TestSetup.PumpUntil(() => sent != null && notice != null, 10);
            Assert.False(sent.Success);
            Assert.NotNull(notice);
        }
    }

    [Fact]
    public void OnlyTheEvaluationNumberOfSymbolsIsRequestedWhileUnlicensed()
    {
        Settings settings = TestSetup.NewSettings();
        var symbols = new[] { "A", "B", "C", "D", "E", "F", "G" };
        using (var proxy = new TestProxy(request => string.Empty))
        using (ComponentManager components = TestSetup.CreateComponents(settings, proxy, Array.ConvertAll(symbols, s => new Stock(s, Exchange.NASDAQ))))
        {
            components.Get<QuoteRetriever>().Start();
            TestSetup.PumpUntil(() => proxy.Requests.Count > 0, 10);
            Assert.Equal("GET http://download.finance.yahoo.com/d/quotes.csv?s=A,B,C,D,E, HTTP/1.1", proxy.Requests[0]);
        }
    }
}
