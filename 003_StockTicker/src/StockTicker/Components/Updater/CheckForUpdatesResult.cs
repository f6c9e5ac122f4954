/*
 * Outcomes of an update check, each set to an explicit integer value.
 */
namespace StockTicker.Components.Updater
{
    public enum CheckForUpdatesResult : int
    {
        NoUpdateAvailable = 0,
        UpdateAvailable = 1,
        UpdateAvailableAndAlreadyDownloaded = 2,
        Error = 3
    }
}
