using System;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Ipc;
using StockTicker.Components.IPCService;

namespace StockTicker
{
    /// <summary>
    /// Hands the command-line commands (/show, /exit, ...) to the running instance's
    /// IPCCommandManager, which IPCService publishes on IPC port "StockTicker_Java_IPC" as
    /// "StockTicker". With no instance running, the commands are dropped.
    /// </summary>
    public class ArgumentHandler
    {
        private static readonly string ServiceUrl = "ipc://StockTicker_Java_IPC/StockTicker";

        private readonly string[] arguments;

        public ArgumentHandler(string[] args)
        {
            arguments = args;
        }

        public void HandleArguments()
        {
            if (ChannelServices.GetChannel("ipc client") == null)
                ChannelServices.RegisterChannel(new IpcClientChannel(), false);
            var commandManager = (IPCCommandManager)Activator.GetObject(typeof(IPCCommandManager), ServiceUrl);
            try
            {
                foreach (string command in arguments)
                    commandManager.HandleCommand(command);
            }
            catch (RemotingException)
            {
            }
            catch (System.Net.Sockets.SocketException)
            {
            }
        }
    }
}
