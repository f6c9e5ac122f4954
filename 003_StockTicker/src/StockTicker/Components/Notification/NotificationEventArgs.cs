using System;
using System.Timers;
using NLog;

namespace StockTicker.Components.Notification
{
    /// <summary>
    /// Event data that carries a notification message.
    /// </summary>
    public class NotificationEventArgs : EventArgs
    {
        /// <summary>
        /// Text of the notification.
        /// </summary>
        public string Message;

        public NotificationEventArgs(string message)
        {
            Message = message;
        }
    }
}
