/*
 * Drives QuoteRetriever against a TestProxy that answers every request with an empty body. Five
 * empty replies from the Yahoo source must switch the source to MSN with an "MSN" notification.
 * MSN failing as well must end with "No quote sources working" and no other notification.
 */
using System.Collections.Generic;
using StockTicker.Components;
using StockTicker.Components.Notification;
using StockTicker.Components.QuoteRetriever;
using StockTicker.Utility;
using Xunit;

public class QuoteRetrieverTests
{
    [Fact]
    public void FiveEmptyDownloadsSwitchTheSourceToMsnAndThenGiveUp()
    {
        Settings settings = TestSetup.NewSettings();
        int yahooRequests = 0;
        // From the fifth empty Yahoo reply on, the refresh interval is a minute, which the switch
        // must not wait for; MSN's replies set it back to a second.
        using (var proxy = new TestProxy(request =>
        {
            // Requests are counted inside the reply function on the proxy's thread, so the
            // interval changes exactly at the fifth request.
            if (request.Contains("download.finance.yahoo.com") && ++yahooRequests == 5)
                settings.Set(QuoteRetriever.RefreshEveryNumberSetting, 60);
            if (request.Contains("data.msn.com/"))
                settings.Set(QuoteRetriever.RefreshEveryNumberSetting, 1);
            return string.Empty;
        }))
        using (ComponentManager components = TestSetup.CreateComponents(settings, proxy, new Stock("MSFT", Exchange.NASDAQ)))
        {
            var notifications = new List<string>();
            components.Get<Notifier>().Notify += (sender, e) => notifications.Add(e.Message);
            components.Get<QuoteRetriever>().Start();

            // The "MSN" notification marks the switch, and by then exactly five Yahoo requests
            // must have been made.
            TestSetup.PumpUntil(() => notifications.Contains("MSN"), 40);
            Assert.Contains("MSN", notifications);
            // The proxy thread adds to Requests under this same lock.
            lock (proxy.Requests)
            {
                Assert.Equal(5, proxy.Requests.FindAll(r => r.Contains("download.finance.yahoo.com")).Count);
            }
            TestSetup.PumpUntil(() => proxy.Requests.Exists(r => r.Contains("data.msn.com/")), 10);
            // The MSN request lists the symbols followed by a comma.
            Assert.Contains(proxy.Requests, r => r.StartsWith("GET http://data.msn.com/external/standalone/tickerDataforMyQs.aspx?ajax=true&symbols=MSFT,"));

            // MSN failing as well ends the switching.
            TestSetup.PumpUntil(() => notifications.Contains("No quote sources working"), 40);
            Assert.Equal(new[] { "MSN", "No quote sources working" }, notifications);
        }
    }
}
