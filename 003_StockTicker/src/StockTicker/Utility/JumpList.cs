using System.Reflection;
using StockTicker.Components.IPCService;
using Windows7.DesktopIntegration;

namespace StockTicker.Utility
{
    /// <summary>
    /// The taskbar jump list: one task per IPC command, each starting the program with the command's
    /// key, which the running instance then receives over IPC.
    /// </summary>
    public static class JumpList
    {
        private static JumpListManager jumpList;

        public static bool UseJumpLists()
        {
            return Windows7Taskbar.SupportsJumpLists;
        }

        public static void InitializeAppId()
        {
            if (UseJumpLists())
                Windows7Taskbar.SetCurrentProcessAppId(ProductInfo.GetCompany() + "." + ProductInfo.GetName());
        }

        public static void InitializeJumpList()
        {
            if (!UseJumpLists())
                return;
            jumpList = new JumpListManager(ProductInfo.GetCompany() + "." + ProductInfo.GetName());
            foreach (IPCCommand command in IPCCommandManager.Commands.Values)
            {
                ShellLink task = new ShellLink();
                task.Title = command.Description;
                task.Path = Assembly.GetEntryAssembly().Location;
                task.Arguments = command.Key;
                jumpList.AddUserTask(task);
            }
            jumpList.Refresh();
        }
    }
}
