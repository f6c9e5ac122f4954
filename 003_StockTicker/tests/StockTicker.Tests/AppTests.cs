/*
 * End-to-end checks of the running application. Each test builds components through TestSetup with
 * a fresh Settings object and sends their web traffic to a local TestProxy, which returns fixed
 * replies and records each request line. Private handlers and fields are reached by reflection
 * through Invoke and TestSetup.Member. Results that arrive on other threads or through the message
 * loop are waited for with TestSetup.PumpUntil before anything is asserted.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Windows.Forms;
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
        // The test process takes the single-instance lock first, so the application it launches
        // finds an instance already running.
        Assert.True(SingleInstance.Instance.EnsureOnlyOneInstance());
        try
        {
            // The application is started as a child process through mono, and its path is quoted
            // so a base directory with spaces stays one argument.
            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StockTickerApp.exe") + "\"") { UseShellExecute = false };
            using (Process second = Process.Start(start))
            {
                // The second start must end by itself, within 30000 ms, with exit code 0.
                Assert.True(second.WaitForExit(30000));
                Assert.Equal(0, second.ExitCode);
            }
            // The log file must not exist in storage, which shows that the second start stopped
            // before it wrote any log.
            Assert.False(File.Exists(Path.Combine(Storage.GetStoragePath(), Logging.LogFileName)));
        }
        finally
        {
            // The lock is released in finally, so a failed assertion does not keep it from later
            // tests.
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
            // The command manager reads its components through a static property, so the commands
            // reach the components this test built.
            IPCCommandManager.ComponentManager = components;
            components.Create<IPCService>(components);
            Assert.False(portfolioView.Visible);

            // The argument handler plays the part of a second start. The command travels over IPC
            // and is handled later, so visibility is polled rather than checked at once.
            new ArgumentHandler(new[] { "/togglePortfolio" }).HandleArguments();
            TestSetup.PumpUntil(() => portfolioView.Visible, 10);
            Assert.True(portfolioView.Visible);
        }
        // The channel and its port are given back at the end.
        Assert.DoesNotContain(System.Runtime.Remoting.Channels.ChannelServices.RegisteredChannels, channel => channel.GetType().Name == "IpcChannel");
    }

    [Fact]
    public void SessionEndSavesWindowVisibilityAndSettings()
    {
        string file = TestSetup.NewFileName();
        // The settings use a known file name, so a second Settings object can reload what the
        // handler saved.
        var settings = new Settings(file);
        using (var proxy = new TestProxy(request => string.Empty))
        {
            // The component set is not wrapped in a using block. The session-ending handler works
            // on it as the program would.
            ComponentManager components = TestSetup.CreateComponents(settings, proxy);
            components.Create<TickerWindowController>(settings, components).Visible = true;
            components.Create<PortfolioViewController>(settings, components);
            // Program keeps its settings, component manager and settings listener in private
            // static fields. Reflection fills them with this test's objects before the handler
            // runs.
            Type program = typeof(ArgumentHandler).Assembly.GetType("StockTickerApp.Program");
            var flags = System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static;
            program.GetField("settings", flags).SetValue(null, settings);
            program.GetField("componentManager", flags).SetValue(null, components);
            program.GetField("settingsListener", flags).SetValue(null, new SettingsListener(settings));

            // Both handler arguments are null. The checks below look only at what was written to
            // the settings file.
            program.GetMethod("SystemEvents_SessionEnding", flags).Invoke(null, new object[] { null, null });
        }

        // The reloaded file must show the ticker as visible (true) and the portfolio view, never
        // shown, as false. The quote source must be stored as the integer value of
        // QuoteSource.Yahoo.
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
            // This points WebRequest's default proxy at the TestProxy, so the bug report's POST is
            // recorded.
            proxy.Use();
            var notifier = new Notifier();
            string notice = null;
            notifier.Notify += (sender, e) => notice = e.Message;
            var manager = new BugReportManager(notifier, new Network());
            BugReportEventArgs sent = null;
            manager.OnSendBugReportCompleted += (sender, e) => sent = e;

            // The description holds a space, '&' and '='. It must reach the server as
            // frozen%20%26%20slow%3Dyes, and the '@' in the address must become %40.
            manager.SendBugReport(new BugReportData { EmailAddress = "jane@example.org", Description = "frozen & slow=yes" });
            TestSetup.PumpUntil(() => sent != null, 10);
            Assert.True(sent.Success);
            Assert.Equal("Thanks", sent.Message);
            // The request line must begin with POST, the bug report URL from ProductInfo,
            // '/?email=' and the encoded address. The description must then be followed by an os
            // field.
            Assert.Contains(proxy.Requests, r => r.StartsWith("POST " + ProductInfo.GetBugReportUrl() + "/?email=jane%40example.org&") && r.Contains("&description=frozen%20%26%20slow%3Dyes&os="));

            // Stopping the listener while the default proxy still points at its port makes the
            // next send fail. The test then waits for both a completion with Success false and a
            // notifier message.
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
        // Seven symbols are stored. While the user is unlicensed, only the first five, the
        // evaluation limit, may go into the request.
        var symbols = new[] { "A", "B", "C", "D", "E", "F", "G" };
        using (var proxy = new TestProxy(request => string.Empty))
        using (ComponentManager components = TestSetup.CreateComponents(settings, proxy, Array.ConvertAll(symbols, s => new Stock(s, Exchange.NASDAQ))))
        {
            components.Get<QuoteRetriever>().Start();
            TestSetup.PumpUntil(() => proxy.Requests.Count > 0, 10);
            // The first request is the CSV quote URL with the five symbols joined by commas and a
            // trailing comma.
            Assert.Equal("GET http://download.finance.yahoo.com/d/quotes.csv?s=A,B,C,D,E, HTTP/1.1", proxy.Requests[0]);
        }
    }

    [Fact]
    public void PortfolioViewListsQuotesOpensTheStocksWindowAndAQuotePage()
    {
        Settings settings = TestSetup.NewSettings();
        // The reply has two CSV rows: a full quote, and a row of 0.00 and N/A fields that the grid
        // must show as "XYZ is not a valid symbol".
        using (var proxy = new TestProxy(request => "\"Microsoft Corporation\",\"MSFT\",415.25,21034500,+2.75,\"+0.67%\"\n\"XYZ\",\"XYZ\",0.00,N/A,N/A,\"N/A\"\n"))
        using (ComponentManager components = TestSetup.CreateComponents(settings, proxy, new Stock("MSFT", Exchange.NASDAQ), new Stock("XYZ", Exchange.NASDAQ)))
        {
            PortfolioViewController portfolioView = components.Create<PortfolioViewController>(settings, components);
            components.Create<StocksWindowController>(settings, components);
            portfolioView.Visible = true;
            PortfolioView window = TestSetup.WindowOf(portfolioView);
            DataGridView grid = (DataGridView)TestSetup.Member(window, "grid");
            components.Get<QuoteRetriever>().Start();
            // More than one grid row means both quotes have arrived.
            TestSetup.PumpUntil(() => grid.Rows.Count > 1, 20);
            Assert.Contains(grid.Rows[0].Cells.Cast<DataGridViewCell>(), cell => "415.25".Equals(cell.FormattedValue));
            Assert.Contains(grid.Rows[1].Cells.Cast<DataGridViewCell>(), cell => "XYZ is not a valid symbol".Equals(cell.Value));

            ((Button)TestSetup.Member(window, "stocksButton")).PerformClick();
            // Clicking stocksButton must make the stocks window controller, created earlier from
            // the same components, visible.
            Assert.True(components.Get<StocksWindowController>().Visible);

            // The cursor is placed just inside cell (0,0) and row 0 is selected before the
            // double-click handler runs. The page then opened must name MSFT.
            Rectangle cell0 = grid.GetCellDisplayRectangle(0, 0, false);
            Cursor.Position = grid.PointToScreen(new Point(cell0.X + 2, cell0.Y + 2));
            grid.Rows[0].Selected = true;
            Invoke(window, "grid_DoubleClick");
            TestSetup.PumpUntil(() => OpenedInBrowser().Contains("MSFT"), 10);
            Assert.Contains("MSFT", OpenedInBrowser());
        }
    }

    [Fact]
    public void AboutWindowNamesTheProductAndOpensACopyOfTheLog()
    {
        Settings settings = TestSetup.NewSettings();
        // The log file in storage is overwritten with marker text, so the copy can be recognized.
        string log = Path.Combine(Storage.GetStoragePath(), Logging.LogFileName);
        File.WriteAllText(log, "about test");
        using (var about = new AboutWindowController(settings, new ComponentManager(settings)))
        {
            about.Visible = true;
            AboutWindow window = TestSetup.WindowOf(about);
            Assert.Equal(new[] { ProductInfo.GetName(), "Version " + ProductInfo.GetVersion(), "Copyright " + ProductInfo.GetCompany(), "Evaluation version, 5" },
                         new[] { "lblProductName", "lblVersion", "lblCompanyName", "lblEvalMessage" }.Select(name => ((Label)TestSetup.Member(window, name)).Text));

            // Any earlier copy in the temp folder is deleted first, so the check sees the copy
            // made by this click.
            string copy = Path.Combine(Path.GetTempPath(), Logging.LogFileName);
            File.Delete(copy);
            Invoke(window, "lnkViewLogFile_LinkClicked", null, null);
            // The copy goes to the temp folder under the log's own file name, and that copy's path
            // is what must be opened.
            Assert.Contains("about test", File.ReadAllText(copy));
            TestSetup.PumpUntil(() => OpenedInBrowser().Contains(copy), 10);
            Assert.Contains(copy, OpenedInBrowser());
        }
        // The marker log is removed after the window is disposed.
        File.Delete(log);
    }

    [Fact]
    public void TrayMenuHasAnItemPerCommandAndDoubleClickShowsTheTicker()
    {
        Settings settings = TestSetup.NewSettings();
        using (var proxy = new TestProxy(request => string.Empty))
        using (ComponentManager components = TestSetup.CreateComponents(settings, proxy))
        {
            IPCCommandManager.ComponentManager = components;
            TickerWindowController ticker = components.Create<TickerWindowController>(settings, components);
            PortfolioViewController portfolioView = components.Create<PortfolioViewController>(settings, components);
            SystemTrayIcon tray = components.Create<SystemTrayIcon>(settings, components);
            // _contextMenu is private. Its item texts must equal the command descriptions, in the
            // order of IPCCommandManager.Commands.
            MenuItem[] items = ((ContextMenu)TestSetup.Member(tray, "_contextMenu")).MenuItems.Cast<MenuItem>().ToArray();
            Assert.Equal(IPCCommandManager.Commands.Values.Select(command => command.Description), items.Select(item => item.Text));

            // Each item keeps its command argument in Tag. Clicking the /togglePortfolio item must
            // show the portfolio view only and leave the ticker hidden.
            items.Single(item => (string)item.Tag == "/togglePortfolio").PerformClick();
            TestSetup.PumpUntil(() => portfolioView.Visible, 10);
            Assert.True(portfolioView.Visible);
            Assert.False(ticker.Visible);
            // The tray's private double-click handler is called directly and must show the ticker.
            Invoke(tray, "_HandleDoubleClick", null, EventArgs.Empty);
            Assert.True(ticker.Visible);
        }
    }

    private static void Invoke(object owner, string name, params object[] arguments)
    {
        // Only non-public instance methods are found. With no arguments given, the method gets a
        // null sender and EventArgs.Empty; otherwise the given arguments are passed as they are.
        owner.GetType().GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(owner, arguments.Length == 0 ? new object[] { null, EventArgs.Empty } : arguments);
    }

    /// <summary>
    /// What the browser stand-in was asked to open so far.
    /// </summary>
    private static string OpenedInBrowser()
    {
        // BROWSER_LOG names the file of open requests. The whole file is read again on each call,
        // so polling sees entries added later.
        return File.ReadAllText(Environment.GetEnvironmentVariable("BROWSER_LOG"));
    }
}
