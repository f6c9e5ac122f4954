using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using NLog;
using StockTicker.Components;
using StockTicker.Components.QuoteRetriever;
using StockTicker.Components.WindowBehavior;
using StockTicker.Utility;

namespace StockTicker.UI
{
    /// <summary>
    /// Shows the active portfolio's quotes in the ticker window, formatted with the saved quote
    /// format, and applies the ticker settings to the window whenever they change. The window can
    /// be dragged, resized at its side edges (neither while Locked) and has the Paused/Locked menu.
    /// </summary>
    public class TickerWindowController : WindowController<TickerWindow>
    {
        private static Logger logger = LogManager.GetCurrentClassLogger();

        private readonly QuoteRetriever quoteRetriever;
        private readonly WindowBehaviorManager behaviorManager;
        private List<Quote> quotes = new List<Quote>();

        public TickerWindowController(Settings settings, ComponentManager componentManager)
            : base(settings)
        {
            window = new TickerWindow();

            settings.SetIfNonexistent(TickerWindow.PausedSetting, false);
            settings.SetIfNonexistent(TickerWindow.LockedSetting, false);
            settings.SetIfNonexistent(TickerWindow.FontSetting, "Arial");
            settings.SetIfNonexistent(TickerWindow.FontSizeSetting, 12);
            settings.SetIfNonexistent(TickerWindow.ScrollSpeedSetting, 5);
            settings.SetIfNonexistent(TickerWindow.AlwaysOnTopSetting, true);
            settings.SetIfNonexistent(TickerWindow.ForegroundColorSetting, Color.White.ToArgb());
            settings.SetIfNonexistent(TickerWindow.BackgroundColorSetting, Color.Black.ToArgb());
            settings.SetIfNonexistent(TickerWindow.ErrorColorSetting, Color.Yellow.ToArgb());
            settings.SetIfNonexistent(TickerWindow.OpacitySetting, 100);
            settings.SetIfNonexistent(TickerWindow.QuoteFormatSetting, QuoteFormatter.DefaultFormat);
            settings.SetIfNonexistent(TickerWindow.AntialiasSetting, true);
            ApplySettings(new List<string> {
                TickerWindow.PausedSetting, TickerWindow.FontSetting, TickerWindow.ScrollSpeedSetting,
                TickerWindow.ForegroundColorSetting, TickerWindow.BackgroundColorSetting,
                TickerWindow.ErrorColorSetting, TickerWindow.OpacitySetting, TickerWindow.AntialiasSetting });
            // Under Mono a window manager takes "above" only from a window that is already shown.
            window.Shown += (sender, e) => AlwaysOnTop = settings.Get<bool>(TickerWindow.AlwaysOnTopSetting);
            this.settings.SettingChanged += settings_SettingChanged;

            if (HasSavedPosition)
            {
                LoadWindowPosition();
            }
            else
            {
                Rectangle screen = Screen.PrimaryScreen.WorkingArea;
                window.Bounds = new Rectangle(screen.Left, screen.Top, screen.Width, window.Height);
            }
            LoadWindowSize();
            if (HasSavedVisibility)
                LoadWindowVisibility();

            behaviorManager = new WindowBehaviorManager(window, settings, true, true, true);

            quoteRetriever = componentManager.Get<QuoteRetriever>();
            quoteRetriever.OnQuotesRetrieved += quoteRetriever_OnQuotesRetrieved;
        }

        private void quoteRetriever_OnQuotesRetrieved(object sender, QuotesRetrievedEventArgs e)
        {
            quotes = e.Quotes;
            ShowQuotes();
        }

        private void ShowQuotes()
        {
            QuoteFormatter formatter;
            try
            {
                formatter = new QuoteFormatter(settings.Get<string>(TickerWindow.QuoteFormatSetting));
            }
            catch (System.ArgumentException ex)
            {
                logger.WarnException("Invalid quote format; using the default.", ex);
                formatter = new QuoteFormatter();
            }
            window.Items = formatter.Format(quotes);
        }

        private void settings_SettingChanged(object sender, List<string> names)
        {
            ApplySettings(names);
        }

        private void ApplySettings(List<string> names)
        {
            if (names.Contains(TickerWindow.PausedSetting))
                window.Paused = settings.Get<bool>(TickerWindow.PausedSetting);
            if (names.Contains(TickerWindow.FontSetting) || names.Contains(TickerWindow.FontSizeSetting))
                window.Font = FontUtils.GetValidFont(settings.Get<string>(TickerWindow.FontSetting), settings.Get<int>(TickerWindow.FontSizeSetting));
            if (names.Contains(TickerWindow.ScrollSpeedSetting))
                window.ScrollSpeed = settings.Get<int>(TickerWindow.ScrollSpeedSetting);
            if (names.Contains(TickerWindow.AlwaysOnTopSetting))
                AlwaysOnTop = settings.Get<bool>(TickerWindow.AlwaysOnTopSetting);
            if (names.Contains(TickerWindow.ForegroundColorSetting))
                window.ForeColor = Color.FromArgb(settings.Get<int>(TickerWindow.ForegroundColorSetting));
            if (names.Contains(TickerWindow.BackgroundColorSetting))
                window.BackColor = Color.FromArgb(settings.Get<int>(TickerWindow.BackgroundColorSetting));
            if (names.Contains(TickerWindow.ErrorColorSetting))
                window.ErrorColor = Color.FromArgb(settings.Get<int>(TickerWindow.ErrorColorSetting));
            if (names.Contains(TickerWindow.OpacitySetting))
                window.Opacity = settings.Get<int>(TickerWindow.OpacitySetting) / 100.0;
            if (names.Contains(TickerWindow.AntialiasSetting))
                window.Antialias = settings.Get<bool>(TickerWindow.AntialiasSetting);
            if (names.Contains(TickerWindow.QuoteFormatSetting))
                ShowQuotes();
            window.Invalidate();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                settings.SettingChanged -= settings_SettingChanged;
                quoteRetriever.OnQuotesRetrieved -= quoteRetriever_OnQuotesRetrieved;
                behaviorManager.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
