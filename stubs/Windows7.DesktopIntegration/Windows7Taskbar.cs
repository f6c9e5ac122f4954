// Stand-in for the Windows 7 taskbar library (namespace Windows7.DesktopIntegration), which no package
// registry serves: only the members that StockTicker.Utility.JumpList and PortfolioView call. There is
// no Windows taskbar here: the application ID and the jump list's tasks are kept in memory and shown
// nowhere, and the taskbar never sends its "button created" message.
using System.Collections.Generic;

namespace Windows7.DesktopIntegration
{
    public static class Windows7Taskbar
    {
        /// <summary>
        /// The window message the taskbar sends when a window's taskbar button has been made.
        /// </summary>
        public static uint TaskbarButtonCreatedMessage
        {
            get { return 0xC000; }
        }

        /// <summary>
        /// Whether this taskbar has jump lists; the stand-in stands for one that does.
        /// </summary>
        public static bool SupportsJumpLists
        {
            get { return true; }
        }

        public static string CurrentProcessAppId { get; private set; }

        public static void SetCurrentProcessAppId(string appId)
        {
            CurrentProcessAppId = appId;
        }
    }

    /// <summary>
    /// A task of a jump list: starts Path with Arguments.
    /// </summary>
    public class ShellLink
    {
        public string Title { get; set; }
        public string Path { get; set; }
        public string Arguments { get; set; }
    }

    public class JumpListManager
    {
        private readonly List<ShellLink> pending = new List<ShellLink>();

        public JumpListManager(string appId)
        {
            AppId = appId;
            Tasks = new List<ShellLink>();
        }

        public string AppId { get; private set; }

        /// <summary>
        /// The tasks the taskbar shows, as of the last Refresh.
        /// </summary>
        public List<ShellLink> Tasks { get; private set; }

        public void AddUserTask(ShellLink task)
        {
            pending.Add(task);
        }

        public void Refresh()
        {
            Tasks = new List<ShellLink>(pending);
        }
    }
}
