/*
 * Result of downloading an update, success or failure, as explicit integers.
 */
namespace StockTicker.Components.Updater
{
    public enum DownloadUpdateResult : int
    {
        DownloadSuccessful = 0,
        DownloadFailed = 1
    }
}
