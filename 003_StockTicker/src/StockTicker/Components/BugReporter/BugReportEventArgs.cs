/*
 * Holds the outcome of a bug report: a success flag and a message.
 */
namespace StockTicker.Components.BugReporter
{
    public class BugReportEventArgs
    {
        public bool Success;
        public string Message;
    }
}
