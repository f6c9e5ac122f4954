/*
 * Sends bug reports to the product's bug report URL on a thread-pool thread and reports the
 * outcome back on the thread that constructed the manager. The constructor creates a hidden
 * control whose handle ties it to the constructing thread. SendBugReport queues the post through
 * Network, then marshals the completion callback through that control and, on failure, also raises
 * a user notification through INotifier. Dispose releases the hidden control.
 */
using System;
using System.Reflection;
using System.ComponentModel;
using System.Windows.Forms;
using StockTicker.Utility;
using StockTicker.Components.Notification;
using NLog;
using System.Threading;

namespace StockTicker.Components.BugReporter
{
    public class BugReportManager : IComponent, IDisposable
    {
        #region Logging
        private static Logger Log = LogManager.GetCurrentClassLogger();
        #endregion
        #region Instance Variables

        /// <summary>
        /// Hidden control used only as a marshaling target; it belongs to the thread that
        /// constructed the manager.
        /// </summary>
        private Control owner;
        private string bugReportUrl;
        private INotifier notifier;
        private Network networkManager;

        #endregion
        #region Delegates

        public delegate void SentBugReportHandler(object sender, BugReportEventArgs args);

        /// <summary>
        /// This is a public delegate field rather than an event, so callers assign or combine it
        /// directly. It is invoked on the owner control's thread after each send, with a success
        /// flag and either the server response or the exception message.
        /// </summary>
        public SentBugReportHandler OnSendBugReportCompleted;

        #endregion
        #region Constructor

        public BugReportManager(INotifier notifier, Network network)
        {
            if (network == null)
            {
                throw new ArgumentNullException("network", "Null network constructing bug report manager.");
            }
            if (notifier == null)
            {
                throw new ArgumentNullException("notifier", "Null notifier constructing bug report manager.");
            }
            Log.Info("Constructing bug report manager.");
            this.bugReportUrl = ProductInfo.GetBugReportUrl();
            this.owner = new Control();
            // Reading Handle forces the window handle to be created now, on this thread. Invoke on
            // a control throws if no handle exists, so without this the completion callback could
            // not be marshaled.
            IntPtr hWnd = this.owner.Handle;
            this.notifier = notifier;
            this.networkManager = network;
        }
        #endregion

        #region Public Methods

        public void SendBugReport(BugReportData data)
        {
            if (data == null)
            {
                throw new ArgumentNullException("data");
            }
            Log.Info("Sending report: " + data.QueryString);
            // The post runs on a thread-pool worker so the caller is not blocked. The report is
            // passed as the work item state and cast back inside.
            ThreadPool.QueueUserWorkItem(delegate(object args)
            {
                BugReportData report = args as BugReportData;
                string query = report.QueryString;
                bool success = false;
                String message;
                try
                {
                    // A separator is added only when neither side has one. For example, a URL
                    // ending in "report" and the query "a=1" become "report/" before posting. The
                    // field itself is updated, so later sends find the slash already there.
                    if (!bugReportUrl.EndsWith("/", StringComparison.OrdinalIgnoreCase)
                     && !query.StartsWith("/", StringComparison.OrdinalIgnoreCase))
                    {
                        bugReportUrl += "/";
                    }
                    Log.Info("Bug report url: " + bugReportUrl);
                    Log.Info("Bug report query: " + query);
                    message = networkManager.Post(bugReportUrl, query);
                    success = true;
                }
                catch (Exception ex)
                {
                    Log.ErrorException("Unexpected exception while sending bug report.", ex);
                    message = ex.Message;
                }
                BugReportEventArgs sentArgs = new BugReportEventArgs();
                sentArgs.Success = success;
                sentArgs.Message = message;
                // This check skips the marshaling call when nobody has subscribed. It is repeated
                // on the owner thread because the delegate may be cleared in between. Invoke is
                // synchronous, so the worker waits until the handlers return.
                if (OnSendBugReportCompleted != null)
                {
                    owner.Invoke(new MethodInvoker(delegate()
                    {
                        if (OnSendBugReportCompleted != null)
                        {
                            OnSendBugReportCompleted(this, sentArgs);
                        }
                    }));
                }
                // Failures are announced through the notifier in addition to the callback.
                if (!success)
                {
                    this.notifier.FireNotification(this, "Fehler beim senden des Fehlerberichts: " + message);
                }

            }, data);
        }

        #endregion

        #region IComponent Interface
        #region Destructor

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing && owner != null)
            {
                this.owner.Dispose();
            }
        }
        #endregion
        #endregion
    }
}
