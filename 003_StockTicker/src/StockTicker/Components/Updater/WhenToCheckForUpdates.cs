/*
 * Update-check schedule setting: disabled, at startup, or every few days.
 */
namespace StockTicker.Components.Updater
{
    public enum WhenToCheckForUpdates : int
	{
		Off = 0,
		OnStartup = 1,
		EveryXDays = 2
	}
}
