using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Windows.Forms;
using StockTicker.Components;
using StockTicker.Components.Notification;
using StockTicker.Components.Portfolios;
using StockTicker.Components.QuoteRetriever;
using StockTicker.Utility;
using Xunit;

public class QuoteRetrieverTests
{
    /// <summary>
    /// A proxy on 127.0.0.1 that answers every request with an empty page and keeps the request lines.
    /// </summary>
    private sealed class EmptyProxy : IDisposable
    {
        private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
        public readonly List<string> Requests = new List<string>();

        public EmptyProxy()
        {
            listener.Start();
            new Thread(() =>
            {
                try
                {
                    while (true)
                    {
                        using (TcpClient client = listener.AcceptTcpClient())
                        using (var reader = new StreamReader(client.GetStream()))
                        {
                            string line = reader.ReadLine();
                            lock (Requests) Requests.Add(line);
                            while (!string.IsNullOrEmpty(reader.ReadLine())) { }
                            byte[] reply = System.Text.Encoding.ASCII.GetBytes("HTTP/1.0 200 OK\r\nContent-Length: 0\r\nConnection: close\r\n\r\n");
                            client.GetStream().Write(reply, 0, reply.Length);
                        }
                    }
                }
                catch (SocketException) { }
                catch (ObjectDisposedException) { }
            }) { IsBackground = true }.Start();
        }

        public int Port
        {
            get { return ((IPEndPoint)listener.LocalEndpoint).Port; }
        }

        public void Dispose()
        {
            listener.Stop();
        }
    }

    [Fact]
    public void FiveEmptyDownloadsSwitchTheSourceToMsn()
    {
        Settings settings = TestSetup.NewSettings();
        settings.Set(QuoteRetriever.QuoteSourceSetting, (int)QuoteRetriever.QuoteSource.Yahoo);
        settings.Set(QuoteRetriever.RefreshEveryNumberSetting, 1);
        settings.Set(QuoteRetriever.RefreshEveryPeriodSetting, (int)QuoteRetriever.Periods.Seconds);
        IWebProxy systemProxy = WebRequest.DefaultWebProxy;
        using (var proxy = new EmptyProxy())
        using (var components = new ComponentManager(settings))
        {
            WebRequest.DefaultWebProxy = new WebProxy("http://127.0.0.1:" + proxy.Port + "/");
            var notifications = new List<string>();
            components.Create<Notifier>().Notify += (sender, e) => notifications.Add(e.Message);
            components.Create<PortfolioManager>(settings, components.Get<Notifier>()).GetActive().Stocks.Add(new Stock("MSFT", Exchange.NASDAQ));
            components.Create<QuoteRetriever>(settings, components).Start();
            try
            {
                DateTime deadline = DateTime.Now.AddSeconds(40);
                while (!notifications.Contains("MSN") && DateTime.Now < deadline)
                {
                    Application.DoEvents();
                    Thread.Sleep(20);
                }
                Assert.Contains("MSN", notifications);
                lock (proxy.Requests)
                {
                    Assert.Equal(5, proxy.Requests.FindAll(r => r.Contains("download.finance.yahoo.com")).Count);
                }
                while (DateTime.Now < deadline && proxy.Requests.FindAll(r => r.Contains("data.msn.com/")).Count == 0)
                {
                    Application.DoEvents();
                    Thread.Sleep(20);
                }
                Assert.Contains(proxy.Requests, r => r.StartsWith("GET http://data.msn.com/external/standalone/tickerDataforMyQs.aspx?ajax=true&symbols=MSFT,"));
            }
            finally
            {
                WebRequest.DefaultWebProxy = systemProxy;
            }
        }
    }
}
