namespace StockTicker
{
    /// <summary>
    /// State of the running program.
    /// </summary>
    public static class Globals
    {
        public static bool IsApplicationRunning { get; set; }
    }
}
