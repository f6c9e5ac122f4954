/*
 * Delivers notification messages to subscribers of Notify on the thread that created the Notifier.
 * A hidden control created in the constructor gives it that thread affinity. A call to
 * FireNotification from any other thread is reposted to that thread, where Notify is raised.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using NLog;
using System.Runtime.CompilerServices;

namespace StockTicker.Components.Notification
{
    public class Notifier : IComponent, INotifier, IDisposable
    {
        #region Logging

        private static Logger Log = LogManager.GetCurrentClassLogger();
        #endregion

        #region Delegates

        public delegate void NotifyEvent(object sender, NotificationEventArgs args);
        #endregion

        #region Private Fields

        private Control form;
        #endregion

        #region Constructor

        public Notifier()
        {
            Log.Info("Creating Notifier.");
            form = new Control();
            // Touching Handle creates the window handle now. Without it, InvokeRequired reports
            // false and BeginInvoke cannot be used, so calls from other threads would raise Notify
            // on the calling thread.
            IntPtr hWnd = form.Handle;
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// The text is wrapped in NotificationEventArgs; a null message throws before anything is
        /// queued.
        /// </summary>
        public void FireNotification(object source, string message)
        {
            if (message == null)
            {
                throw new ArgumentNullException("message");
            }
            FireNotification(source, new NotificationEventArgs(message));
        }
        public void FireNotification(object source, NotificationEventArgs args)
        {
            if (args == null)
            {
                throw new ArgumentNullException("args");
            }
            // BeginInvoke queues this same overload on the owner thread and returns at once, so
            // the caller does not wait. On that thread InvokeRequired is false, so the event is
            // raised there.
            if (this.form.InvokeRequired)
            {
                this.form.BeginInvoke(new NotifyEvent(this.FireNotification), new object[] { source, args });
                return;
            }
            if (this.Notify != null)
            {
                this.Notify(source, args);
            }
        }
        #endregion
        #region INotifier

        public event NotifyEvent Notify;
        #endregion
        #region IDisposable

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing && this.form != null)
            {
                this.form.Dispose();
            }
        }
        #endregion
    }
}
