namespace StockTicker.Localization
{
    /// <summary>
    /// Captions of the user interface.
    /// </summary>
    public static class Interface
    {
        public static string TickerOptionsTabTitle { get { return "Ticker"; } }
    }

    /// <summary>
    /// Texts of errors raised by the code.
    /// </summary>
    public static class Errors
    {
        public static string ErrorSettingsNull { get { return "settings"; } }
    }

    /// <summary>
    /// Texts shown by widgets to the user.
    /// </summary>
    public static class Widgets
    {
        public static string OptionsFontSizeInvalid { get { return "Please enter a font size from 4 to 72."; } }
    }
}
