/*
 * Holds one shared set of colors, pens and brushes in static fields, created once when the type is
 * first used; the static constructor then makes the focus pen dotted.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace StockTicker.Utility
{
    public class GraphicsObjects
    {
        public static Color GradientStartColor = Color.FromArgb(224, 218, 212);
        public static Color GradientEndColor = Color.FromArgb(246, 245, 243);
        public static Color PanelBackgroundColor = Color.FromArgb(239, 235, 231);

        public static Pen FocusPen = new Pen(Color.Black);

        public static Pen OutlinePen = new Pen(Color.FromArgb(152, 140, 128));

        public static Color ActiveTabColor = Color.FromArgb(242, 239, 236);
        public static Color InactiveTabColor = Color.FromArgb(239, 235, 231);

        public static Brush SelectionHighlightBrush = new SolidBrush(Color.FromArgb(245, 221, 194));

        /// <summary>
        /// Copies the outline pen's color at initialization; Color is a value type, so later
        /// changes to the pen's color leave this brush unchanged.
        /// </summary>
        public static Brush OutlinePenBrush = new SolidBrush(OutlinePen.Color);

        static GraphicsObjects()
        {
            FocusPen.DashStyle = DashStyle.Dot;
        }
    }
}
