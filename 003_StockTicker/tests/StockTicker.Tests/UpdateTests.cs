/*
 * Tests of the update check, its schedule, how the update window reacts, and how the installer is
 * handed over. Each test points web requests at a TestProxy that replies with an update file built
 * by UpdateFile. It then drives an UpdateManager and waits through the message loop for the
 * completion event; Check wraps that wait for checks started by hand. Some tests dispose the proxy
 * partway through, so the following check fails. The install test finds the started AppRunner by
 * reading /proc.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using StockTicker.Components;
using StockTicker.Components.Notification;
using StockTicker.Components.Updater;
using StockTicker.UI;
using StockTicker.Utility;
using Xunit;

public class UpdateTests
{
    /// <summary>
    /// Builds the XML an update server returns: one UpdateFile entry naming the product, its
    /// version and a download URL whose last part is the given file name.
    /// </summary>
    private static string UpdateFile(string product, string version, string download)
    {
        return "<UpdateFiles>\n  <UpdateFile ProductName=\"" + product + "\">\n    <ChangesURL>http://www.ticker-vendor.example/changes.html</ChangesURL>\n" +
               "    <ProductVersion>" + version + "</ProductVersion>\n    <DownloadURL>http://www.ticker-vendor.example/downloads/" + download + "</DownloadURL>\n" +
               "  </UpdateFile>\n</UpdateFiles>\n";
    }

    /// <summary>
    /// Runs one check by hand and returns its result. The handler is removed afterwards because one
    /// manager is checked several times in a test, and a check started this way must report
    /// UserInitiated.
    /// </summary>
    private static UpdateManager.CheckForUpdatesEventArgs Check(UpdateManager manager)
    {
        UpdateManager.CheckForUpdatesEventArgs result = null;
        UpdateManager.OnCheckForUpdatesCompleteHandler handler = (sender, e) => result = e;
        manager.OnCheckForUpdatesComplete += handler;
        manager.CheckForUpdates();
        TestSetup.PumpUntil(() => result != null, 20);
        manager.OnCheckForUpdatesComplete -= handler;
        Assert.NotNull(result);
        Assert.True(result.UserInitiated);
        return result;
    }

    [Fact]
    public void CheckOffersOnlyANewerVersionOfThisProductThatIsNotIgnored()
    {
        Settings settings = TestSetup.NewSettings();
        // A unique download name, so that an installer file left in the temp folder cannot make
        // the first check report the update as already downloaded.
        string download = "Setup-" + Guid.NewGuid().ToString("N") + ".exe";
        string reply = UpdateFile("StockTicker", "1.1.0.0", download);
        // The lambda reads reply as each request comes in, so assigning reply below changes what
        // the next check sees.
        using (var proxy = new TestProxy(request => reply))
        {
            proxy.Use();
            var manager = new UpdateManager(settings, new Notifier());

            UpdateManager.CheckForUpdatesEventArgs newer = Check(manager);
            Assert.Equal(CheckForUpdatesResult.UpdateAvailable, newer.Result);
            Assert.Equal(new Version(1, 1, 0, 0), newer.UpdateDescription.ProductVersion);
            // The proxy records each request line, so this shows the check asked for the product's
            // update URL.
            Assert.Contains(proxy.Requests, r => r.StartsWith("GET " + ProductInfo.GetAutoUpdateUrl()));

            // A file with the download's name in the temp folder turns UpdateAvailable into
            // UpdateAvailableAndAlreadyDownloaded; it is deleted so later checks find no download.
            File.WriteAllText(Path.Combine(Path.GetTempPath(), download), "installer");
            Assert.Equal(CheckForUpdatesResult.UpdateAvailableAndAlreadyDownloaded, Check(manager).Result);
            File.Delete(Path.Combine(Path.GetTempPath(), download));

            // The running product's own version is not newer, and a far newer version of another
            // product is not offered either.
            reply = UpdateFile("StockTicker", ProductInfo.GetVersion().ToString(), download);
            Assert.Equal(CheckForUpdatesResult.NoUpdateAvailable, Check(manager).Result);
            reply = UpdateFile("AnotherProduct", "9.0.0.0", download);
            Assert.Equal(CheckForUpdatesResult.NoUpdateAvailable, Check(manager).Result);

            reply = UpdateFile("StockTicker", "1.1.0.0", download);
            Check(manager);
            manager.IgnoreUpdate();
            manager.Dispose();
            var restarted = new UpdateManager(settings, new Notifier());
            Assert.Equal(CheckForUpdatesResult.NoUpdateAvailable, Check(restarted).Result);
        }
    }

    [Fact]
    public void CheckWithoutTheServerIsAnErrorWithANotice()
    {
        Settings settings = TestSetup.NewSettings();
        var proxy = new TestProxy(request => string.Empty);
        proxy.Use();
        // Disposing right after Use leaves requests aimed at a proxy that no longer answers, so
        // the check fails and the notifier reports it.
        proxy.Dispose();
        var notifier = new Notifier();
        string notice = null;
        notifier.Notify += (sender, e) => notice = e.Message;

        Assert.Equal(CheckForUpdatesResult.Error, Check(new UpdateManager(settings, notifier)).Result);
        Assert.StartsWith("Error occurred when checking for updates", notice);
    }

    [Fact]
    public void ADueScheduledCheckRunsAtStartAndTheScheduleGoesOn()
    {
        Settings settings = TestSetup.NewSettings();
        using (var proxy = new TestProxy(request => UpdateFile("StockTicker", "1.1.0.0", "Setup.exe")))
        {
            proxy.Use();
            var manager = new UpdateManager(settings, new Notifier());
            UpdateManager.CheckForUpdatesEventArgs result = null;
            manager.OnCheckForUpdatesComplete += (sender, e) => result = e;
            // On a fresh settings file a scheduled check is due, so Start runs one at once. That
            // check is not user-initiated, and a timer is left for the next one.
            manager.Start();
            TestSetup.PumpUntil(() => result != null, 20);
            Assert.Equal(CheckForUpdatesResult.UpdateAvailable, result.Result);
            Assert.False(result.UserInitiated);
            Assert.NotNull(TestSetup.Member(manager, "updateTimer"));
            manager.Stop();
        }
    }

    [Fact]
    public void AFailedCheckTakesBackTheOfferedDownload()
    {
        Settings settings = TestSetup.NewSettings();
        var components = new ComponentManager(settings);
        var proxy = new TestProxy(request => UpdateFile("StockTicker", "1.1.0.0", "Setup.exe"));
        proxy.Use();
        // Made through the same component manager the update window controller is given. A check
        // made after the proxy is gone must hide the Download button that the earlier check
        // showed.
        var manager = components.Create<UpdateManager>(settings, new Notifier());
        using (var updateWindow = new UpdateWindowController(settings, components))
        {
            UpdateWindow window = TestSetup.WindowOf(updateWindow);
            Check(manager);
            Assert.True(window.DownloadButton.Visible);
            proxy.Dispose();
            Check(manager);
            Assert.False(window.DownloadButton.Visible);
        }
    }

    [Fact]
    public void InstallHandsTheDownloadOverToAppRunner()
    {
        Settings settings = TestSetup.NewSettings();
        string download = "Setup-" + Guid.NewGuid().ToString("N") + ".exe";
        using (var proxy = new TestProxy(request => UpdateFile("StockTicker", "1.1.0.0", download)))
        {
            proxy.Use();
            var manager = new UpdateManager(settings, new Notifier());
            Check(manager);
            manager.InstallUpdate();

            // AppRunner's arguments after its own path: this process's ID, the word install, and
            // the download's path under the temp folder.
            string expected = Process.GetCurrentProcess().Id + " install " + Path.GetTempPath() + Path.DirectorySeparatorChar + download;
            string[] handOver = null;
            // Polled for up to 10 seconds, since AppRunner may not be running yet. Each AppRunner
            // found is also killed, so nothing it would start goes on.
            TestSetup.PumpUntil(() => (handOver = AppRunnerCommandLines().FirstOrDefault(args => string.Join(" ", args.Skip(1)) == expected)) != null, 10);
            Assert.NotNull(handOver);
            Assert.Equal(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AppRunner.exe"), handOver[0]);
        }
    }

    /// <summary>
    /// The command lines (program and arguments, without "mono") of the running AppRunner processes;
    /// each is ended once read.
    /// </summary>
    private static string[][] AppRunnerCommandLines()
    {
        // Every numeric folder under /proc is a running process.
        return Directory.GetDirectories("/proc").Select(dir => Path.GetFileName(dir)).Where(pid => pid.All(char.IsDigit)).Select(pid =>
        {
            try
            {
                // cmdline holds the arguments separated by NUL bytes, with one more NUL at the
                // end.
                string[] args = File.ReadAllText("/proc/" + pid + "/cmdline").TrimEnd('\0').Split('\0');
                // Starting from AppRunner.exe drops the runtime's path in front of it.
                int start = Array.FindIndex(args, a => a.EndsWith("AppRunner.exe"));
                if (start < 0)
                    return null;
                Process.GetProcessById(int.Parse(pid)).Kill();
                return args.Skip(start).ToArray();
            }
            catch (Exception)
            {
                // A process that ended, or that cannot be read between listing and reading, is
                // skipped.
                return null;
            }
        }).Where(args => args != null).ToArray();
    }
}
