using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Text;
using System.Windows.Forms;
using StockTicker.Components.WindowBehavior;
using StockTicker.Controls;
using StockTicker.Utility;

namespace StockTicker.UI
{
    /// <summary>
    /// The scrolling ticker window: a borderless strip that moves its items from right to left and
    /// starts again at the right edge once the last one has left. Items are drawn one after the
    /// other, with a wider gap between quotes; a direction item is drawn as an arrow.
    /// </summary>
    public class TickerWindow : BaseForm, IWindowBehaviorTarget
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

        private const int ItemGap = 6;
        private const int QuoteGap = 30;

        private readonly Timer scrollTimer = new Timer();
        private List<TickerSymbol> items = new List<TickerSymbol>();
        private float offset;
        private float contentWidth;
        private int operations;

        public TickerWindow()
        {
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
            MinimumSize = new Size(50, 10);
            Text = "Ticker";
            ErrorColor = Color.Yellow;
            Antialias = true;
            ScrollSpeed = 5;
            scrollTimer.Interval = 25;
            scrollTimer.Tick += delegate { ScrollStep(); };
            scrollTimer.Start();
        }

        /// <summary>
        /// The formatted quotes to scroll; the scroll position is kept across updates.
        /// </summary>
        public List<TickerSymbol> Items
        {
            get { return items; }
            set
            {
                items = value ?? new List<TickerSymbol>();
                Measure();
                Invalidate();
            }
        }

        /// <summary>
        /// 1 (slow) to 20 (fast): half a pixel per step for each unit, 40 steps a second.
        /// </summary>
        public int ScrollSpeed { get; set; }

        public bool Paused { get; set; }

        public Color ErrorColor { get; set; }

        public bool Antialias { get; set; }

        /// <summary>
        /// The left edge of the first item, in client coordinates.
        /// </summary>
        internal float ScrollOffset
        {
            get { return offset; }
        }

        public void BeginOperation()
        {
            operations++;
        }

        public void EndOperation()
        {
            if (operations > 0)
                operations--;
        }

        /// <summary>
        /// Up is green and down red, as in the portfolio view; errors take the error colour and the
        /// rest the foreground colour.
        /// </summary>
        internal Color GetColor(TickType type)
        {
            switch (type)
            {
                case TickType.Up:
                    return Color.Green;
                case TickType.Down:
                    return Color.Red;
                case TickType.Error:
                    return ErrorColor;
                default:
                    return ForeColor;
            }
        }

        /// <summary>
        /// Moves the items one step left, unless paused or while the window is dragged or resized.
        /// </summary>
        internal void ScrollStep()
        {
            if (Paused || operations > 0)
                return;
            offset -= ScrollSpeed * 0.5f;
            if (offset + contentWidth < 0)
                offset = ClientSize.Width;
            Invalidate();
        }

        protected override void OnFontChanged(EventArgs e)
        {
            base.OnFontChanged(e);
            Height = Font.Height + 8;
            Measure();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            e.Graphics.TextRenderingHint = Antialias ? TextRenderingHint.AntiAlias : TextRenderingHint.SingleBitPerPixelGridFit;
            float x = offset;
            float y = (ClientSize.Height - Font.Height) / 2f;
            for (int i = 0; i < items.Count; i++)
            {
                TickerSymbol item = items[i];
                // An error item has no quote: it stands alone.
                if (i > 0 && (item.Quote == null || item.Quote != items[i - 1].Quote))
                    x += QuoteGap - ItemGap;
                string text = TextOf(item);
                using (Brush brush = new SolidBrush(GetColor(item.TickType)))
                {
                    e.Graphics.DrawString(text, Font, brush, x, y);
                }
                x += e.Graphics.MeasureString(text, Font).Width + ItemGap;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                scrollTimer.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// The width of all items with their gaps (at most), for knowing when they have left.
        /// </summary>
        private void Measure()
        {
            contentWidth = 0;
            using (Graphics graphics = CreateGraphics())
            {
                foreach (TickerSymbol item in items)
                    contentWidth += graphics.MeasureString(TextOf(item), Font).Width + QuoteGap;
            }
        }

        /// <summary>
        /// A direction item has no text: it shows as an up or down arrow, or '=' for no change.
        /// </summary>
        private static string TextOf(TickerSymbol item)
        {
            if (!string.IsNullOrEmpty(item.Text))
                return item.Text;
            switch (item.TickType)
            {
                case TickType.Up:
                    return "\u25B2";
                case TickType.Down:
                    return "\u25BC";
                default:
                    return "=";
            }
        }
    }
}
