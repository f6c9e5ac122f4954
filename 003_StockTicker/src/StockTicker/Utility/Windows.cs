/*
 * Win32 helpers for forms: ShowNoActivate shows a form by passing its handle to the user32
 * ShowWindow function, and Messages holds constants for the session-ending window messages.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace StockTicker.Utility
{
    public class Windows
    {
        [DllImport("user32.dll")]
        static extern bool ShowWindow(IntPtr hwnd, Int32 nCmdShow);

        public static void ShowNoActivate(Form form)
        {
            // The null check comes first because reading form.Handle on a null form would throw a
            // NullReferenceException.
            if (form == null) throw new ArgumentNullException("form");
            ShowWindow(form.Handle, 8);
        }

        public static class Messages
        {
            public const Int32 WM_QUERYENDSESSION = 0x0011;
            public const Int32 WM_ENDSESSION = 0x0016;
        }
    }
}
