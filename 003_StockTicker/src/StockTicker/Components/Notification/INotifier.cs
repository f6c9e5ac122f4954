/*
 * Contract for raising notifications, either from message text or from prepared event arguments,
 * to subscribers of Notify.
 */
namespace StockTicker.Components.Notification
{
    public interface INotifier
    {
        event Notifier.NotifyEvent Notify;
        void FireNotification(object source, string message);
        void FireNotification(object source, NotificationEventArgs e);
    }
}
