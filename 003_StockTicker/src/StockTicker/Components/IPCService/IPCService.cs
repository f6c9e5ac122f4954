/*
 * Exposes IPCCommandManager to other processes over .NET Remoting on a named IPC port. The channel
 * is built when the instance is created. The constructor registers it together with the service
 * type, and Dispose unregisters it.
 */
using System;
using System.Collections;
using System.Runtime.Remoting;
using System.Runtime.Serialization.Formatters;
using System.Security.Principal;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Ipc;
using System.ComponentModel;
using NLog;
using System.Windows.Forms;

namespace StockTicker.Components.IPCService
{
    public class IPCService : IComponent, IDisposable
    {
        #region Logging

        private static Logger Log = LogManager.GetCurrentClassLogger();
        #endregion

        #region Fields

        /// <summary>
        /// As a field initializer, this creates the channel before the constructor body registers
        /// it.
        /// </summary>
        IpcChannel channel = CreateChannel("StockTicker_Java_IPC");
        private Control owner;
        #endregion

        private static IpcChannel CreateChannel(string portName)
        {
            IDictionary properties = new Hashtable();
            properties["portName"] = portName;
            // Only the current Windows user's identity is authorized to connect to the port.
            properties["authorizedGroup"] = WindowsIdentity.GetCurrent().Name;
            BinaryServerFormatterSinkProvider serverProvider = new BinaryServerFormatterSinkProvider();
            // The Low filter level limits server-side deserialization to the basic remoting types.
            serverProvider.TypeFilterLevel = TypeFilterLevel.Low;
            return new IpcChannel(properties, null, serverProvider);
        }

        #region Constructor

        public IPCService(ComponentManager componentManager)
        {
            ChannelServices.RegisterChannel(channel);
            // In Singleton mode, one IPCCommandManager instance serves every client call at the
            // URI "StockTicker".
            RemotingConfiguration.RegisterWellKnownServiceType(typeof(IPCCommandManager), "StockTicker", WellKnownObjectMode.Singleton);
        }
        #endregion
        #region IComponent Interface
        #region IDisposable

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Frees the named port, so the next start can register it again.
                ChannelServices.UnregisterChannel(channel);
            }
        }
        #endregion

        #endregion
    }
}
