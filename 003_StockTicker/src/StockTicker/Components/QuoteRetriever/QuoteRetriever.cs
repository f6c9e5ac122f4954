/*
 * Polls a stock-quote provider on a background thread and hands the parsed quotes to subscribers
 * on the thread that built the retriever. The constructor seeds default settings, builds a
 * downloader and parser pair for the configured source, and prepares a worker thread, which Start
 * launches. The worker wakes every second and downloads once refreshAt has passed. Empty downloads
 * count as failures, and the fifth in a row runs SwitchProviders, which marks the failing source
 * false and rebuilds the pair for the other one. objectLock keeps a download and parse from seeing
 * a half-swapped pair.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Windows.Forms;
using NLog;
using StockTicker.Components.Notification;
using StockTicker.Components.Portfolios;
using StockTicker.Utility;

namespace StockTicker.Components.QuoteRetriever {
    public class QuoteRetriever : IComponent, IDisposable {
        public delegate void OnQuotesRetrievedHandler(object sender, QuotesRetrievedEventArgs args);

        public enum Periods {
            Seconds,

            Minutes,

            Hours,

            Days
        }

        public enum QuoteSource {
            Yahoo,

            Msn,

            Undefined
        }

        /// <summary>
        /// Number of consecutive empty downloads before a switch. Each failure waits for the next
        /// refresh time, so the fifth comes about four intervals after the first.
        /// </summary>
        private static readonly int retryAttempts = 5;
        private static Logger logger = LogManager.GetCurrentClassLogger();

        private readonly object objectLock = new object();

        public static readonly int MinRefreshInterval = 1;
        public static readonly int MaxRefreshInterval = 99;

        public static string RefreshEveryNumberSetting = "QuoteRetriever:refreshEveryNumber";
        public static string RefreshEveryPeriodSetting = "QuoteRetriever:refreshEveryPeriod";
        public static string QuoteSourceSetting = "QuoteRetriever:quoteSource";

        /// <summary>
        /// True while a source counts as working. Both start true, SwitchProviders sets them false,
        /// and the worker sets the original source back to true when it answers again.
        /// </summary>
        private readonly Dictionary<QuoteSource, bool> sourceStatus = new Dictionary<QuoteSource, bool>();
        private IQuoteDownloader downloader;
        private IQuoteParser parser;
        /// <summary>
        /// Cleared when both sources have failed. While false, NextRefreshAt schedules five seconds
        /// ahead and failures no longer count toward a switch. A successful download sets it again.
        /// </summary>
        private bool isAllowedToContinue = true;
        /// <summary>
        /// The configured source captured at the first switch, Undefined otherwise. While that
        /// source is marked false, every cycle retries it.
        /// </summary>
        private QuoteSource originalQuoteSource = QuoteSource.Undefined;

        private Thread quoteThread;

        /// <summary>
        /// MinValue makes the worker download on its next pass, within about a second. Both the
        /// worker and the UI-side callbacks write it.
        /// </summary>
        private DateTime refreshAt = DateTime.MinValue;
        private Settings settings;
        private PortfolioManager portfolioManager;
        private Notifier notifier;

        /// <summary>
        /// Volatile so that Dispose, called from another thread, ends the loop.
        /// </summary>
        private volatile bool keepRunning;
        private Control syncInvoke;

        /// <summary>
        /// Consecutive empty downloads. Reset by a successful download and by SwitchProviders.
        /// </summary>
        private int tryCounter;
        public event OnQuotesRetrievedHandler OnQuotesRetrieved;

        public QuoteRetriever(Settings settings, ComponentManager componentManager) {
            if (settings == null) {
                throw new ArgumentNullException("settings");
            }

            if (componentManager == null) {
                throw new ArgumentNullException("componentManager");
            }

            this.settings = settings;
            notifier = componentManager.Get<Notifier>();
            portfolioManager = componentManager.Get<PortfolioManager>();
            syncInvoke = new Control();
            // Reading Handle creates the window handle on the constructing thread. Invoke and
            // BeginInvoke from the worker then run on that thread, and raiseEvent sees
            // IsHandleCreated as true.
            syncInvoke.Handle.ToInt32();

            sourceStatus[QuoteSource.Msn] = true;
            sourceStatus[QuoteSource.Yahoo] = true;

            // Defaults for the first run: Yahoo, every 30 seconds.
            this.settings.SetIfNonexistent(QuoteSourceSetting, (int)QuoteSource.Yahoo);
            this.settings.SetIfNonexistent(RefreshEveryNumberSetting, 30);
            this.settings.SetIfNonexistent(RefreshEveryPeriodSetting, (int)Periods.Seconds);

            // Just in case
            if (this.settings.Get<int>(RefreshEveryNumberSetting) == 0) {
                this.settings.Set(RefreshEveryNumberSetting, 5);
            }

            CreateQuoteInterfaces();

            this.settings.SettingChanged += SettingsSettingChanged;

            quoteThread = new Thread(() => {
                // Dispose clears it to end the loop.
                keepRunning = true;
                // Gives subscribers an immediate empty result when the active portfolio has no
                // stocks.
                if (portfolioManager.GetActive().Stocks.Count == 0) {
                    raiseEvent(new List<Quote>());
                }
                while (keepRunning) {
                    if (DateTime.Now >= refreshAt) {
                        string downloadedData = string.Empty;
                        List<Quote> quotes = new List<Quote>();
                        // No stocks means no download. An empty list is raised and the next
                        // refresh is scheduled, so the loop sleeps on its following passes.
                        if (portfolioManager.GetActive().Stocks.Count == 0) {
                            raiseEvent(quotes);
                            refreshAt = NextRefreshAt();
                            continue;
                        }

                        try {
                            List<Stock> stocks = portfolioManager.GetActive().Stocks;
                            // Only the first GetMaxNumberOfSymbols stocks are requested and
                            // parsed; the rest get no quote.
                            if (stocks.Count > ProductInfo.GetMaxNumberOfSymbols()) {
                                stocks = stocks.GetRange(0, ProductInfo.GetMaxNumberOfSymbols());
                            }

                            lock (objectLock) {
                                downloadedData = downloader.DownloadQuotes(stocks);

                                // After a switch, the current provider is downloaded first, then
                                // the original is rebuilt and tried again. For example, with Yahoo
                                // configured but switched to MSN: if Yahoo returns data, it is
                                // marked working, its data replaces MSN's, and the Yahoo pair
                                // stays. Otherwise the MSN pair is rebuilt and MSN's data is used.
                                if ((originalQuoteSource == QuoteSource.Yahoo || originalQuoteSource == QuoteSource.Msn)
                                    && sourceStatus[originalQuoteSource] == false) {
                                    if (originalQuoteSource == QuoteSource.Yahoo) {
                                        CreateYahooQuoteInterfaces();
                                    } else if (originalQuoteSource == QuoteSource.Msn) {
                                        CreateMSNQuoteInterfaces();
                                    }

                                    string secondDownloadData = downloader.DownloadQuotes(stocks);
                                    if (string.IsNullOrEmpty(secondDownloadData)) {
                                        if (originalQuoteSource == QuoteSource.Yahoo) {
                                            CreateMSNQuoteInterfaces();
                                        } else if (originalQuoteSource == QuoteSource.Msn) {
                                            CreateYahooQuoteInterfaces();
                                        }
                                    } else {
                                        // Both sources are fine
                                        sourceStatus[originalQuoteSource] = true;
                                        downloadedData = secondDownloadData;
                                    }
                                }
                            }

                            if (downloadedData == string.Empty) {
                                // Set before a switch, which asks for the new provider sooner.
                                refreshAt = NextRefreshAt();
                                if (isAllowedToContinue) {
                                    tryCounter++;
                                    Thread.Sleep(1000);
                                    // Equality fires exactly on the fifth failure. The counter
                                    // then restarts at zero inside SwitchProviders.
                                    if (tryCounter == retryAttempts) {
                                        // Only the first switch records the configured source, so
                                        // later switches keep the original.
                                        if (originalQuoteSource == QuoteSource.Undefined) {
                                            originalQuoteSource = (QuoteSource)settings.Get<int>(QuoteSourceSetting);
                                        }

                                        // Invoke blocks the worker until SwitchProviders has
                                        // finished on the control's thread.
                                        syncInvoke.Invoke(new MethodInvoker(SwitchProviders));
                                    }
                                }

                                // No event is raised for an empty download, so subscribers keep
                                // their previous quotes.
                                continue;
                            }

                            // Parsing under the lock ensures the parser belongs to the same source
                            // as the downloader that produced the data.
                            lock (objectLock) {
                                tryCounter = 0;
                                isAllowedToContinue = true;
                                quotes = parser.ParseQuotes(downloadedData, stocks);
                            }
                        } catch (System.Net.WebException) {
                            Quote quote = new Quote();
                            quote.Status = QuoteStatus.NetworkError;
                            quotes.Add(quote);
                        }

                        refreshAt = NextRefreshAt();
                        raiseEvent(quotes);
                    }
                    // Sets the one-second granularity for both refresh times and shutdown.
                    Thread.Sleep(1000);
                }
            }) {
                Name = "Quote Retriever",
                IsBackground = true
            };
        }

        /// <summary>
        /// Thread.Start throws if called a second time, so a retriever can only be started once.
        /// </summary>
        public void Start() {
            refreshAt = DateTime.MinValue;
            logger.Info("Starting quotes retriever");
            quoteThread.Start();
        }

        public void OpenQuoteInWebBrowser(Quote quote) {
            if (quote != null) {
                // The browser opens on a pool thread, so the caller is not blocked. It uses
                // whichever downloader is current when the work item runs.
                ThreadPool.QueueUserWorkItem(delegate {
                    downloader.OpenQuoteInWebBrowser(quote);
                });
            }
        }

        internal void ForceUpdate() {
            // The worker downloads on its next pass, within about a second.
            refreshAt = DateTime.MinValue;
        }

        private void SettingsSettingChanged(Object sender, List<string> settingKeys) {
            // An interval change reschedules from now. A source change rebuilds the pair, which
            // also forces an immediate refresh.
            if (settingKeys.Contains(RefreshEveryNumberSetting) || settingKeys.Contains(RefreshEveryPeriodSetting)) {
                refreshAt = NextRefreshAt();
            }
            if (settingKeys.Contains(QuoteSourceSetting)) {
                CreateQuoteInterfaces();
            }
        }

        /// <summary>
        /// Builds the configured source's pair, or the other source's pair if the configured one is
        /// marked failed, and forces a refresh. An unknown value only logs and leaves the current
        /// pair in place.
        /// </summary>
        private void CreateQuoteInterfaces() {
            lock (objectLock) {
                QuoteSource quoteSource = (QuoteSource)settings.Get<int>(QuoteSourceSetting);

                if (quoteSource == QuoteSource.Yahoo) {
                    if (sourceStatus[QuoteSource.Yahoo]) {
                        CreateYahooQuoteInterfaces();
                    } else {
                        CreateMSNQuoteInterfaces();
                    }

                    refreshAt = DateTime.MinValue;
                } else if (quoteSource == QuoteSource.Msn) {
                    if (sourceStatus[QuoteSource.Msn]) {
                        CreateMSNQuoteInterfaces();
                    } else {
                        CreateYahooQuoteInterfaces();
                    }

                    refreshAt = DateTime.MinValue;
                } else {
                    logger.Error("Unknown quote source");
                }
            }
        }

        /// <summary>
        /// Replaces both fields together. The worker calls this and its Yahoo counterpart inside
        /// objectLock; other callers go through CreateQuoteInterfaces, which takes the lock.
        /// </summary>
        private void CreateMSNQuoteInterfaces() {
            logger.Info("Creating MSN quote interface");
            downloader = new MSNQuoteDownloader(new Network());
            parser = new MSNQuoteParser(notifier);
        }

        private void CreateYahooQuoteInterfaces() {
            logger.Info("Creating Yahoo! quote interface");
            downloader = new YahooQuoteDownloader(new Network());
            parser = new YahooQuoteParser();
        }

        /// <summary>
        /// Runs on the control's thread. It works out which source just failed, marks it false, and
        /// either rebuilds for the other source or, if both are down, stops counting failures.
        /// </summary>
        private void SwitchProviders() {
            string newQuoteProvider = string.Empty;
            tryCounter = 0;

            // The setting itself is left as is; CreateQuoteInterfaces picks the other provider
            // because the current one is now marked false. After a first switch the provider in
            // use, the one that failed, is the other.
            int failedSource = settings.Get<int>(QuoteSourceSetting);
            // The setting is not changed by a switch, so a configured source that is already
            // marked false means the other source is the one in use. Example: setting Yahoo, Yahoo
            // false, so MSN is the one that failed.
            if (failedSource == (int)QuoteSource.Yahoo && !sourceStatus[QuoteSource.Yahoo]) {
                failedSource = (int)QuoteSource.Msn;
            } else if (failedSource == (int)QuoteSource.Msn && !sourceStatus[QuoteSource.Msn]) {
                failedSource = (int)QuoteSource.Yahoo;
            }
            switch (failedSource) {
                case (int)QuoteSource.Yahoo:
                    sourceStatus[QuoteSource.Yahoo] = false;
                    newQuoteProvider = "MSN";
                    break;
                case (int)QuoteSource.Msn:
                    sourceStatus[QuoteSource.Msn] = false;
                    newQuoteProvider = "Yahoo!";
                    break;
                default:
                    logger.Error("Unknown quote source " + settings.Get<int>(QuoteSourceSetting));
                    return;
            }

            // Both sources are down. The user is notified, subscribers get an empty list, the
            // setting is put back to the original source, and the captured original is cleared.
            // Both status entries stay false.
            if (sourceStatus[QuoteSource.Yahoo] == false && sourceStatus[QuoteSource.Msn] == false) {
                string message = "No quote sources working";
                logger.Error(message);
                notifier.FireNotification(this, message);
                isAllowedToContinue = false;
                raiseEvent(new List<Quote>());
                settings.Set(QuoteSourceSetting, (int)originalQuoteSource);
                originalQuoteSource = QuoteSource.Undefined;
            } else {
                CreateQuoteInterfaces();
                notifier.FireNotification(this, newQuoteProvider);
                logger.Warn("Quote source problem, switching to " + newQuoteProvider);
            }

            // Tries again one second later, whether with the new provider or with the five-second
            // cadence set by isAllowedToContinue.
            refreshAt = DateTime.Now.AddSeconds(1.0);
        }

        private void raiseEvent(List<Quote> list) {
            // If the handle was never created or has been destroyed, the event is dropped.
            // Subscribers are read on the control's thread when the call runs, not when it is
            // queued.
            if (syncInvoke.IsHandleCreated) {
                syncInvoke.BeginInvoke(new OnQuotesRetrievedHandler((object sender, QuotesRetrievedEventArgs e) => {
                    if (OnQuotesRetrieved != null) {
                        OnQuotesRetrieved(this, e);
                    }
                }), this, new QuotesRetrievedEventArgs(DateTime.Now, list));
            }
        }

        /// <summary>
        /// Example: 30 with Seconds gives now plus 30 seconds, and 2 with Minutes gives now plus
        /// two minutes. An unrecognised period falls through to MinValue, which means refresh
        /// immediately.
        /// </summary>
        private DateTime NextRefreshAt() {
            DateTime value = DateTime.MinValue;
            if (isAllowedToContinue) {
                switch ((Periods)settings.Get<int>(RefreshEveryPeriodSetting)) {
                    case Periods.Seconds:
                        value = DateTime.Now.AddSeconds(settings.Get<int>(RefreshEveryNumberSetting));
                        break;

                    case Periods.Minutes:
                        value = DateTime.Now.AddMinutes(settings.Get<int>(RefreshEveryNumberSetting));
                        break;

                    case Periods.Hours:
                        value = DateTime.Now.AddHours(settings.Get<int>(RefreshEveryNumberSetting));
                        break;

                    case Periods.Days:
                        value = DateTime.Now.AddDays(settings.Get<int>(RefreshEveryNumberSetting));
                        break;
                }
            } else {
                value = DateTime.Now.AddSeconds(5.0);
            }

            return value;
        }

        public void Dispose() {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing) {
            if (disposing) {
                // The loop exits after its current sleep; the thread is not joined. Disposing the
                // control makes raiseEvent drop later events.
                keepRunning = false;
                quoteThread = null;
                if (syncInvoke != null) {
                    syncInvoke.Dispose();
                }
                settings.SettingChanged -= SettingsSettingChanged;
            }
        }
    }
}
