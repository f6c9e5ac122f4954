using System;
using System.Runtime.InteropServices;

namespace StockTicker.Core.Utility
{
    public static class NativeMethods
    {
        /// <summary>
        /// A rectangle region with rounded corners (gdi32), for Region.FromHrgn.
        /// </summary>
        [DllImport("gdi32.dll")]
        public static extern IntPtr CreateRoundRectRgn(int left, int top, int right, int bottom, int widthEllipse, int heightEllipse);

        /// <summary>
        /// Frees a region or other GDI object (gdi32).
        /// </summary>
        [DllImport("gdi32.dll")]
        public static extern bool DeleteObject(IntPtr handle);
    }
}
