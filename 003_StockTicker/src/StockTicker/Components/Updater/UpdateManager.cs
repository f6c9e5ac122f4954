/*
 * Checks a web-hosted update file for a newer release of this product, downloads it to the temp
 * folder and hands it to a separate installer process. Check sends the request from a thread-pool
 * thread. The reply is passed through a hidden control to the thread that built the object, where
 * checkClient_DownloadStringCompleted parses it, records updateURL, updateLocalFilePath,
 * updateName and updateLocalVersion, and raises OnCheckForUpdatesComplete. DownloadUpdate,
 * InstallUpdate and IgnoreUpdate rely on those fields, so a check that reports an update has to
 * come first. The schedule and the ignored versions are read from Settings at construction and
 * written back by SaveSettings.
 */
namespace StockTicker.Components.Updater
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Globalization;
    using System.IO;
    using System.Net;
    using System.Threading;
    using System.Timers;
    using System.Windows.Forms;
    using NLog;
    using StockTicker.Utility;
    using StockTicker.Components.Notification;
    using StockTicker.Components.Updater;

    /// <summary>
    /// Checks for software updates, downloads them, and asks operating system to install them.
    /// </summary>
    public class UpdateManager : StockTicker.Components.IComponent
    {
        /// <summary>
        /// Keys for the schedule, the mode, the ignored versions and the last check time in
        /// Settings. LoadSettings and SaveSettings both read and write these same keys.
        /// </summary>
        private static readonly string KEY_DAYS = "autoupdate:days";
        private static readonly string KEY_UPDATEWHEN = "autoupdate:when";
        private static readonly string KEY_IGNOREDUPDATES = "autoupdate:ignvers";
        private static readonly string KEY_AUTOUPDATE_LASTCHECK = "autoupdate:lastcheck";
        private static Logger logger = LogManager.GetCurrentClassLogger();
        // Triggered when a check for updates has completed
        public event OnCheckForUpdatesCompleteHandler OnCheckForUpdatesComplete;
        // Triggered when an update has been downloaded
        public event OnDownloadUpdateCompleteHandler OnDownloadUpdateComplete;
        // Triggered when an update is downloading
        public event OnDownloadProgressChangeHandler OnDownloadProgressChange;
        Settings settings;
        Notifier notifier;
        // Web server URL used to query for program updates
        string autoUpdateFileUrl;
        /// <summary>
        /// Current schedule, filled by LoadSettings and replaced by Configure. Check stamps its
        /// LastCheckDate each time it runs.
        /// </summary>
        UpdateSettings updateSettings;
        /// <summary>
        /// Exists only while running in EveryXDays mode; Stop disposes it and sets it back to null.
        /// </summary>
        System.Timers.Timer updateTimer;
        bool isRunning = false;
        // used to check for updates on startup only the first time Start is run
        bool firstRun = true;
        /// <summary>
        /// Hidden control whose handle binds BeginInvoke to the constructing thread, so check
        /// replies are handled there rather than on a pool thread.
        /// </summary>
        Control eventsInvoker;
        /// <summary>
        /// Reset to null at the start of each reply and set only when that reply holds a
        /// non-ignored newer version. DownloadUpdate throws while it is null.
        /// </summary>
        string updateURL;
        string updateName;
        string updateLocalFilePath;
        Version updateLocalVersion;
        /// <summary>
        /// Client for the current download, replaced on each DownloadUpdate and used by
        /// CancelDownload.
        /// </summary>
        WebClient webClient;
        List<Version> ignoredUpdates = new List<Version>();

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="settings">Settings manager.</param>
        /// <param name="notifier">Notifier manager.</param>
        public UpdateManager(Settings settings, Notifier notifier)
        {
            if (settings == null)
            {
                throw new ArgumentNullException("settings");
            }

            if (notifier == null)
            {
                throw new ArgumentNullException("notifier");
            }

            // create the UI invoker
            this.eventsInvoker = new Control();
            //HACK: this triggers the UI thread to properly dispatch invokes to this control
            this.eventsInvoker.Handle.ToInt32();

            // Settings must be assigned before LoadSettings reads from it.
            this.settings = settings;
            this.notifier = notifier;

            // load settings
            this.LoadSettings();

            this.autoUpdateFileUrl = ProductInfo.GetAutoUpdateUrl();
        }

        /// <summary>
        /// Sets the URL of the update file.
        /// </summary>
        /// <param name="value"></param>
        public string UpdateURL
        {
            set
            {
                try
                {
                    // Uri(string) throws for null, relative or malformed text. Any such failure
                    // becomes the ArgumentException below, and the previous URL is kept.
                    new Uri(value);          // sanity check - test whether it's valid
                    this.autoUpdateFileUrl = value;
                }
                catch (Exception)
                {
                    throw new ArgumentException(
                        "The URL specified is not valid for downloading updates - please double-check the URL for mistakes!");
                }
            }
        }

        #region IComponent Members

        /// <summary>
        /// Configures AutoUpdate with the given settings
        /// </summary>
        /// <param name="settings"></param>
        public void Configure(UpdateSettings settings)
        {
            if (settings == null)
            {
                throw new ArgumentNullException("settings");
            }

            // Out-of-range values are rejected before anything is stored or saved.
            if (settings.Days < 0 || settings.Days > 1000)
            {
                throw new ArgumentOutOfRangeException("The number of days must be between 0 and 1000 - please specify a different number of days.");
            }

            // An equal configuration neither saves nor restarts the schedule.
            if (settings.Equals(this.updateSettings))
            {
                // nothing changed so skip updating
                return;
            }

            logger.Info("Settings changed - configuring UpdateManager");

            this.updateSettings = settings;
            this.SaveSettings();

            // Restarting applies the new mode. Because firstRun is already false, an OnStartup
            // configuration does not check again here.
            if (this.isRunning == true)
            {
                this.Stop();
                this.Start();
            }
        }

        /// <summary>
        /// Gets the current configuration for AutoUpdate
        /// </summary>
        /// <returns></returns>
        public UpdateSettings GetConfiguration()
        {
            // Callers get a new UpdateSettings built from the current one, not the stored instance
            // itself.
            return new UpdateSettings(this.updateSettings);
        }

        /// <summary>
        /// Checks for software updates
        /// </summary>
        public void CheckForUpdates()
        {
            // Passing true makes the completion event report UserInitiated.
            this.Check(true);
        }

        /// <summary>
        /// Downloads AutoUpdate
        /// </summary>
        public void DownloadUpdate()
        {
            if (this.updateURL == null)
            {
                throw new System.ApplicationException("DownloadUpdate was called, but there is no file to download.  Call CheckForUpdates to retrieve the URL of a file to download.");
            }

            try
            {
                // The target is the temp-folder file named after the URL's last segment,
                // recomputed here from the URL.
                this.updateLocalFilePath = this.GetLocalSaveFileName(this.updateURL);
                logger.Info("Starting update download from " + this.updateURL + " to " + this.updateLocalFilePath);

                // Any previous client is disposed, so webClient holds only one download client at
                // a time.
                if (webClient != null)
                {
                    webClient.Dispose();
                }
                webClient = new WebClient();
                webClient.DownloadProgressChanged += new DownloadProgressChangedEventHandler(OnDownloadFilePercentComplete);
                webClient.DownloadFileCompleted += new AsyncCompletedEventHandler(OnDownloadFileComplete);
                // Returns at once. Progress and completion arrive through the two handlers hooked
                // above, and only errors thrown while starting reach the catch below.
                webClient.DownloadFileAsync(new Uri(this.updateURL), this.updateLocalFilePath, this.updateLocalFilePath);
            }
            catch (Exception e)
            {
                logger.ErrorException("Error downloading update", e);
                this.notifier.FireNotification(this, "Error occurred when downloading update: " + e.Message);
            }
        }

        /// <summary>
        /// Needs a prior DownloadUpdate, since webClient is only created there. After cancelling,
        /// it deletes the partial file on a thread-pool thread. It makes up to five attempts 100 ms
        /// apart, retries when the delete throws, and stops after the first attempt that doesn't
        /// throw, so the wait is at most about half a second.
        /// </summary>
        public void CancelDownload()
        {
            logger.Info("Canceling a download");

            this.webClient.CancelAsync();
            Application.DoEvents();
            // The local path is passed as state when the work is queued, so a later DownloadUpdate
            // that changes the field does not redirect the delete.
            ThreadPool.QueueUserWorkItem(new WaitCallback(o =>
            {
                string filename = o as string;
                if (filename != null)
                {
                    // wait while I retry potentially
                    for (int i = 0; i < 5; i++)
                    {
                        try
                        {
                            Thread.Sleep(100);
                            Application.DoEvents();
                            if (File.Exists(filename))
                            {
                                File.Delete(filename);
                            }
                        }
                        catch
                        {
                            // try again if there was an issue
                            continue;
                        }
                        break;
                    }
                }
                return;
            }),this.updateLocalFilePath);
        }

        /// <summary>
        /// Copies WebClient's progress numbers into this class's own event args. Nothing is raised
        /// when there are no subscribers.
        /// </summary>
        private void OnDownloadFilePercentComplete(object sender, DownloadProgressChangedEventArgs e)
        {
            UpdateManager.UpdateDownloadProgressEventArgs args = new UpdateManager.UpdateDownloadProgressEventArgs();
            args.Percent = e.ProgressPercentage;
            args.BytesDownloaded = e.BytesReceived;
            args.TotalBytes= e.TotalBytesToReceive;

            if (OnDownloadProgressChange != null)
            {
                this.OnDownloadProgressChange(this, args);
            }

        }

        /// <summary>
        /// Raises OnDownloadUpdateComplete with the name recorded by the last check. Result is
        /// DownloadSuccessful only when Error is null.
        /// </summary>
        private void OnDownloadFileComplete(object sender, AsyncCompletedEventArgs e)
        {
            // Download is asynchronous - so we need to fire the event here to say that download has completed
            UpdateManager.UpdateDownloadedEventArgs args = new UpdateManager.UpdateDownloadedEventArgs();

            args.Result = (e.Error == null) ? DownloadUpdateResult.DownloadSuccessful : DownloadUpdateResult.DownloadFailed;
            args.UpdateName = this.updateName;
            args.Error = e.Error;

            if (OnDownloadUpdateComplete != null)
            {
                this.OnDownloadUpdateComplete(this, args);
            }
        }

        /// <summary>
        /// Installs the downloaded update - this shuts the program down!
        /// </summary>
        public void InstallUpdate()
        {
            try
            {
                logger.Info("About to shut down and run installer");

                // start AppRunner (beside this program) and tell it about the downloaded file
                ProcessStartInfo startInfo = new ProcessStartInfo();
                // AppRunner.exe is looked for in the application base directory, beside this
                // program's own files.
                startInfo.FileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AppRunner.exe");
                // Example: process id 4242 and a temp file Setup.exe give the arguments 4242
                // install "<temp>\Setup.exe". The quotes keep a path with spaces as one argument.
                startInfo.Arguments = System.Diagnostics.Process.GetCurrentProcess().Id + " install \"" + this.updateLocalFilePath + "\"";
                // Exit is reached only if the process started. A failure goes to the catch, and
                // the program keeps running.
                Process.Start(startInfo);

                // shut down
                Application.Exit();
            }
            catch (Exception e)
            {
                this.notifier.FireNotification(this, "Error occurred when installing update: " + e.Message);
            }
        }

        /// <summary>
        /// Ignores the current update - 
        /// </summary>
        public void IgnoreUpdate()
        {
            // Adds the version recorded by the latest check that found an update. It survives a
            // restart only after SaveSettings runs, which happens on a changed Configure or on
            // Dispose. Repeated calls add duplicates, which Contains still matches.
            this.ignoredUpdates.Add(this.updateLocalVersion);
        }

        /// <summary>
        /// Starts automatic checking for updates
        /// </summary>
        public void Start()
        {
            // Start and Stop must alternate; each throws when called twice in a row.
            if (this.isRunning == true)
            {
                throw new System.ApplicationException("UpdateManager is already started.");
            }

            // Set even when the mode is Off, so Stop does not throw and a later Configure still
            // restarts.
            this.isRunning = true;
            if (this.updateSettings.When == WhenToCheckForUpdates.Off)
            {
                logger.Info("** Configured to never automatically check for Updates.  UpdateManager is not going to be started.");
            }

            // check on startup
            else if (this.updateSettings.When == WhenToCheckForUpdates.OnStartup)
            {
                logger.Info("** UpdateManager started - checking for update on startup.");

                // only check the first time
                if (this.firstRun == true)
                {
                    logger.Info("** This is the first run - performing initial check for updates.");
                    this.Check(false);
                }
                else
                {
                    logger.Info("** This is not the first run - skipping initial check for updates (already checked on startup).");
                }
            }
            // check every x days (time stored in prefs)
            else if (this.updateSettings.When == WhenToCheckForUpdates.EveryXDays)
            {
                logger.Info("** UpdateManager started - checking for update every " + this.updateSettings.Days + " days.");
                TimeSpan span = DateTime.Now.Subtract(this.updateSettings.LastCheckDate);
                // span.Days counts whole days only. With Days 7 and a last check 6 days 23 hours
                // ago it is 6, so no check happens now and the timer takes over once the seven
                // days pass. MinValue is the never-checked default from LoadSettings.
                if (span.Days >= this.updateSettings.Days || this.updateSettings.LastCheckDate == DateTime.MinValue)
                {
                    // check now; the timer below then waits for the next check.
                    logger.Info(span.Days + " days since last check - checking now to see if an update is available.");
                    this.Check(false);
                }
                else
                {
                    logger.Info("** Still waiting to check for updates - just starting timer.");
                }
                // Polls every 30 000 ms. Each tick decides for itself whether a check is due, so
                // the interval stays short even when Days is large.
                this.updateTimer = new System.Timers.Timer(30000);
                this.updateTimer.Elapsed += new ElapsedEventHandler(this.OnTimerElapsed);
                this.updateTimer.AutoReset = true;
                this.updateTimer.Start();
            }
            // Cleared for every mode, so OnStartup checks only on the first Start of this object.
            this.firstRun = false;
        }

        /// <summary>
        /// Stops automatic checking for updates
        /// </summary>
        public void Stop()
        {
            if (this.isRunning == false)
            {
                throw new System.ApplicationException("UpdateManager has already been stopped.");
            }

            logger.Info("UpdateManager is being stopped");
            // Disposing stops further ticks, but a check already queued by Check still completes
            // and raises its event.
            if (this.updateTimer != null)
            {
                logger.Info("Stopping the timer");
                // clean up Timer

                this.updateTimer.Dispose();
                this.updateTimer = null;
            }

            this.isRunning = false;
        }

        /// <summary>
        /// Last time autoupdate was checked
        /// </summary>
        public DateTime LastCheckTime
        {
            set
            {
                // Changes only the in-memory value. It reaches Settings on the next SaveSettings
                // and moves the next EveryXDays due time.
                this.updateSettings.LastCheckDate = value;
            }
            get
            {
                return this.updateSettings.LastCheckDate;
            }
        }

        #endregion

        /// <summary>
        /// Joins the temp folder and the URL's last segment; for example, a URL ending in
        /// /Setup.exe gives the temp folder plus Setup.exe. Two URLs ending in the same name share
        /// one local file.
        /// </summary>
        private string GetLocalSaveFileName(string updateURL)
        {
            string directory = System.IO.Path.GetTempPath();
            string filename = System.IO.Path.GetFileName(updateURL);
            return directory + System.IO.Path.DirectorySeparatorChar + filename;
        }

        #region IDisposable Members

        /// <summary>
        /// Releases any resources used by UpdateManager
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Default implementation of IDisposable
        /// </summary>
        /// <param name="disposing"></param>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.eventsInvoker != null)
                {
                    this.eventsInvoker.Dispose();
                }
                if (this.updateTimer != null)
                {
                    this.updateTimer.Dispose();
                }
                if (this.webClient != null)
                {
                    this.webClient.Dispose();
                }
                // Saving here persists the last check time and the ignored versions when the
                // object is disposed.
                this.SaveSettings();
            }
        }
        #endregion

        private void SaveSettings()
        {
            this.settings.Set<int>(KEY_DAYS, this.updateSettings.Days);
            this.settings.Set<int>(KEY_UPDATEWHEN, (int)this.updateSettings.When);
            // Invariant culture keeps the saved date parseable by LoadSettings whatever the user's
            // regional settings are.
            this.settings.Set<string>(KEY_AUTOUPDATE_LASTCHECK, this.updateSettings.LastCheckDate.ToString(CultureInfo.InvariantCulture.DateTimeFormat));
            string ignoredVersionsSerialized = string.Empty;
            foreach (Version v in this.ignoredUpdates)
            {
                ignoredVersionsSerialized += v.ToString() + "|";
            }
            // Versions are saved as text ending in '|'; for example, 1.2 and 1.3 give "1.2|1.3|".
            // An empty list is written as a lone "|", which LoadSettings splits into no versions.
            if(ignoredVersionsSerialized.Length == 0) ignoredVersionsSerialized = "|";
            this.settings.Set<string>(KEY_IGNOREDUPDATES, ignoredVersionsSerialized);
        }

        /// <summary>
        /// Loads update settings from the persitence layer.
        /// </summary>
        private void LoadSettings()
        {
            this.updateSettings = new UpdateSettings();
            // Defaults apply when a key is missing: check every 7 days in EveryXDays mode, with
            // MinValue as the last check so the first EveryXDays Start checks at once.
            this.updateSettings.Days = this.settings.Get<int>(KEY_DAYS, 7);
            this.updateSettings.When = (WhenToCheckForUpdates)this.settings.Get<int>(KEY_UPDATEWHEN, (int)WhenToCheckForUpdates.EveryXDays);
            this.updateSettings.LastCheckDate = DateTime.Parse(this.settings.Get<string>(KEY_AUTOUPDATE_LASTCHECK, DateTime.MinValue.ToString(CultureInfo.InvariantCulture.DateTimeFormat)), CultureInfo.InvariantCulture.DateTimeFormat);
            this.ignoredUpdates = new List<Version>();
            string ignoredVersions = this.settings.Get<string>(KEY_IGNOREDUPDATES);
            // RemoveEmptyEntries drops the trailing and lone separators that SaveSettings writes.
            string[] versions = ignoredVersions.Split(new char[] { '|' }, StringSplitOptions.RemoveEmptyEntries);
            foreach (string ver in versions)
            {
                this.ignoredUpdates.Add(new Version(ver));
            }
        }

        /// <summary>
        /// Called to perform background-thread check for updates
        /// <param name="userInitiated">Whether the performing this check because the user requested an update check</param>
        /// </summary>
        private void Check(bool userInitiated)
        {
            // The client is created inside the thread-pool callback. DownloadStringAsync returns
            // at once, and its completion handler forwards the reply.
            WaitCallback checkCallback = state =>
            {
                WebClient checkClient = new WebClient();
                checkClient.DownloadStringCompleted += (s, completedArgs) =>
                {
                    // hand the result over to the UI thread
                    this.eventsInvoker.BeginInvoke(new DownloadStringCompletedEventHandler(this.checkClient_DownloadStringCompleted), new object[] { s, completedArgs });
                    // The client is disposed right after the handler is queued, because
                    // BeginInvoke does not wait for the handler to run.
                    checkClient.Dispose();
                };
                // userInitiated travels as the user state and comes back as e.UserState in the
                // completion handler.
                checkClient.DownloadStringAsync(new Uri(this.autoUpdateFileUrl), userInitiated);
            };

            try
            {
                logger.Info("Now Checking for Updates... " + this.autoUpdateFileUrl);
                // Stamped when the check is queued, not when it succeeds, so a failed check still
                // pushes the next scheduled one back by Days.
                this.updateSettings.LastCheckDate = DateTime.Now;

                ThreadPool.QueueUserWorkItem(checkCallback);
            }
            catch (Exception e)
            {
                logger.ErrorException("Error occurred on Check for Updates", e);
                this.notifier.FireNotification(this, "Error occurred when checking for updates: " + e.Message);

            }
        }

        /// <summary>
        /// Called when thread completes
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void checkClient_DownloadStringCompleted(object sender, DownloadStringCompletedEventArgs e)
        {
            // Clearing this first means only an update found in this reply can enable
            // DownloadUpdate.
            this.updateURL = null;          // reset update url for download to null

            CheckForUpdatesEventArgs args = new CheckForUpdatesEventArgs();
            args.UserInitiated = (bool)e.UserState;

            if (e.Error == null && e.Cancelled == false)
            {
                logger.Info("Successfully received reply from update file at server");

                // Got a response - check it
                UpdateFileParser parser = new UpdateFileParser(e.Result);
                // The list is walked in order. Entries for other products only log, and each entry
                // for this product overwrites args.Result, so the last such entry decides it.
                // Example: with 1.0 installed, a single entry for 1.2 gives UpdateAvailable unless
                // 1.2 is in ignoredUpdates.
                List<UpdateDescription> list = parser.Parse();

                if (list.Count == 0)
                {
                    logger.Warn("Even though response was successful, there were no products returned.  Did we get the wrong file?");
                }

                // initial result
                args.Result = CheckForUpdatesResult.NoUpdateAvailable;

                // process list
                foreach (UpdateDescription description in list)
                {
                    // check whether the name is the same as ours
                    if (description.ProductName.Equals(ProductInfo.GetName()))
                    {
                        logger.Info("For product " + description.ProductName + " " + description.ProductVersion);
                        // Now check whether there is a newer version
                        if (description.ProductVersion.CompareTo(ProductInfo.GetVersion()) > 0)
                        {
                            // check if this one is ignored
                            if (this.ignoredUpdates.Contains(description.ProductVersion))
                            {
                                logger.Info("This version " + description.ProductVersion + " was marked to be ignored - doing nothing.");
                                args.Result = CheckForUpdatesResult.NoUpdateAvailable;
                            }
                            else
                            {
                                logger.Info("This version " + description.ProductVersion + " is newer - NEW VERSION AVAILABLE.");
                                args.Result = CheckForUpdatesResult.UpdateAvailable;
                                args.UpdateDescription = description;

                                // store the URL of the download
                                this.updateURL = description.DownloadURL;
                                // The local path is derived here as well, so InstallUpdate works
                                // when the file is already present and DownloadUpdate is skipped.
                                this.updateLocalFilePath = this.GetLocalSaveFileName(this.updateURL);

                                // check if it's already downloaded
                                if (File.Exists(this.updateLocalFilePath))
                                {
                                    FileInfo fi = new FileInfo(this.updateLocalFilePath);
                                    // A zero-length file is deleted and reported as plain
                                    // UpdateAvailable. Any non-empty file with that name counts as
                                    // already downloaded.
                                    if (fi.Length == 0)
                                    {
                                        // there's a zero file, delete it and start again
                                        fi.Delete();
                                    }
                                    else
                                    {
                                        // file looks good
                                        args.Result = CheckForUpdatesResult.UpdateAvailableAndAlreadyDownloaded;
                                    }
                                }

                                // fill in some details
                                this.updateName = description.ProductName + " " + description.ProductVersion;
                                // Kept for IgnoreUpdate, which stores exactly this version.
                                this.updateLocalVersion = description.ProductVersion;
                            }
                        }
                        else
                        {
                            logger.Info("  Current version is the most recent - doing nothing.");
                            args.Result = CheckForUpdatesResult.NoUpdateAvailable;
                        }
                    }
                    else
                    {
                        logger.Info("Ignoring update for " + description.ProductName + " since it's not meant for us!");
                    }
                }
            }
            else
            {
                // Got an error - fire notification, and set result value
                logger.ErrorException("Error occurred on Check for Updates", e.Error);
                // The error message is shown to the user, and Result becomes Error with
                // UpdateDescription left unset.
                this.notifier.FireNotification(this, "Error occurred when checking for updates: " + e.Error.Message);
                args.Result = CheckForUpdatesResult.Error;
            }

            // The event runs on the thread that constructed the object, because this handler is
            // reached through eventsInvoker.BeginInvoke.
            if (OnCheckForUpdatesComplete != null)
            {
                // Fire the event
                this.OnCheckForUpdatesComplete(this, args);
            }
        }

        /// <summary>
        /// Called when time to do a delayed polled timer update check
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnTimerElapsed(object sender, ElapsedEventArgs e)
        {
            // Only re-check if the "next" check date has past - if we're using the daily mode, if you check at noon / noon,
            // and then the next day's check occurs right after that check, we may want to bug them twice because the day has passed.
            DateTime nextCheckTime = this.updateSettings.LastCheckDate.AddDays(this.updateSettings.Days);
            // Example: a last check at noon with Days 7 makes noon seven days later the due time,
            // and the first 30-second tick after that checks. With Days 0 the due time equals the
            // last check itself, so every tick checks again. The timer raises this on a pool
            // thread, but Check only queues work, so the reply still reaches the constructing
            // thread.
            if (nextCheckTime < DateTime.Now)
            {
                logger.Info("Checking for any updates now...");
                this.Check(false);
            }
        }

        #region Nested type: CheckForUpdatesEventArgs

        /// <summary>
        /// Filled by checkClient_DownloadStringCompleted. UpdateDescription is set only when a
        /// non-ignored newer version is found.
        /// </summary>
        public class CheckForUpdatesEventArgs : EventArgs
        {
            public bool UserInitiated;

            public CheckForUpdatesResult Result;

            public UpdateDescription UpdateDescription;
        }

        #endregion

        #region Nested type: OnCheckForUpdatesCompleteHandler

        public delegate void OnCheckForUpdatesCompleteHandler(object sender, CheckForUpdatesEventArgs args);

        #endregion

        #region Nested type: UpdateDownloadedEventArgs

        /// <summary>
        /// Defaults describe a failure until OnDownloadFileComplete fills in the outcome.
        /// </summary>
        public class UpdateDownloadedEventArgs : EventArgs
        {
            public System.Exception Error;

            public DownloadUpdateResult Result = DownloadUpdateResult.DownloadFailed;

            public string UpdateName = string.Empty;
        }

        #endregion

        #region Nested type: UpdateDownloadProgressEventArgs

        /// <summary>
        /// Copied field by field from WebClient's DownloadProgressChangedEventArgs in
        /// OnDownloadFilePercentComplete.
        /// </summary>
        public class UpdateDownloadProgressEventArgs : EventArgs
        {
            public int Percent;

            public long BytesDownloaded;

            public long TotalBytes;
        }

        #endregion

        #region Nested type: OnDownloadUpdateCompleteHandler

        public delegate void OnDownloadUpdateCompleteHandler(object sender, UpdateDownloadedEventArgs args);

        public delegate void OnDownloadProgressChangeHandler(object sender, UpdateDownloadProgressEventArgs args);

        #endregion
    }
}
