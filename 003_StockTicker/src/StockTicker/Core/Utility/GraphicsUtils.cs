using System;
using System.Drawing;
using System.Windows.Forms;

namespace StockTicker.Core.Utility
{
    public static class GraphicsUtils
    {
        /// <summary>
        /// Converts a point in the client area of the window with that handle to screen coordinates.
        /// </summary>
        public static Point ClientToScreen(IntPtr hWnd, Point p)
        {
            return Control.FromHandle(hWnd).PointToScreen(p);
        }
    }
}
