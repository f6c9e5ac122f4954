using StockTicker.Controls;

namespace StockTicker.UI
{
    /// <summary>
    /// The scrolling ticker window.
    /// </summary>
    public class TickerWindow : BaseForm
    {
        public static readonly string PausedSetting = "TickerWindow:Paused";
        public static readonly string LockedSetting = "TickerWindow:Locked";
        public static readonly string FontSetting = "TickerWindow:Font";
        public static readonly string FontSizeSetting = "TickerWindow:FontSize";
        public static readonly string ScrollSpeedSetting = "TickerWindow:ScrollSpeed";
        public static readonly string AlwaysOnTopSetting = "TickerWindow:AlwaysOnTop";
        public static readonly string ForegroundColorSetting = "TickerWindow:ForegroundColor";
        public static readonly string BackgroundColorSetting = "TickerWindow:BackgroundColor";
        public static readonly string ErrorColorSetting = "TickerWindow:ErrorColor";
        public static readonly string OpacitySetting = "TickerWindow:Opacity";
        public static readonly string QuoteFormatSetting = "TickerWindow:QuoteFormat";
        public static readonly string AntialiasSetting = "TickerWindow:Antialias";
    }
}
