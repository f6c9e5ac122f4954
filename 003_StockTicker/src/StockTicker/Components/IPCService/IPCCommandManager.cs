/*
 * Maps command keys such as "/exit" to actions that show, toggle or close the application's
 * windows, and runs them on request. A static constructor builds the table once and creates a
 * hidden control whose handle ties execution to the creating thread. HandleCommand looks a key up
 * and queues its action on that thread with BeginInvoke. The actions reach window controllers
 * through the static ComponentManager, which must be assigned before any command runs.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using StockTicker.UI;
using StockTicker.Utility;
using StockTicker.Components.Updater;

namespace StockTicker.Components.IPCService
{
    /// <summary>
    /// Pairs a command key with a description and the delegate to run.
    /// </summary>
    public class IPCCommand
    {
        private string _description;
        private string _key;
        private MethodInvoker _method;

        public IPCCommand() { }
        public string Description
        {
            get { return _description; }
            set { _description = value; }
        }

        public string Key
        {
            get { return _key; }
            set { _key = value; }
        }

        public MethodInvoker Method
        {
            get { return _method; }
            set { _method = value; }
        }
    }

    /// <summary>
    /// Deriving from MarshalByRefObject lets callers in another application domain use an instance
    /// by reference.
    /// </summary>
    public class IPCCommandManager : MarshalByRefObject, IComponent, IDisposable
    {
        private static ComponentManager _componentManager;
        private static Control _control;
        /// <summary>
        /// Shared by all instances; the default string comparer matches keys exactly and
        /// case-sensitively.
        /// </summary>
        private static Dictionary<string, IPCCommand> _ipcCommands = new Dictionary<string, IPCCommand>();

        static IPCCommandManager()
        {
            // BeginInvoke needs a created handle, and the handle belongs to the thread that first
            // touches this class, so queued commands run on that thread.
            _control = new Control();

            // Hack - Accessing this will force the handle to be initialized.
            _control.Handle.ToInt32();
            IPCCommand command;

            command = new IPCCommand();
            command.Key = "/equity";
            command.Description = "Show the Add Stock window";
            command.Method = new MethodInvoker(ShowEquityWindow);
            // Assigning through the indexer replaces any earlier entry with the same key instead
            // of throwing as Add would.
            Commands[command.Key] = command;

            command = new IPCCommand();
            command.Key = "/options";
            command.Description = "Show the options window";
            command.Method = new MethodInvoker(ShowOptions);
            Commands[command.Key] = command;

            command = new IPCCommand();
            command.Key = "/bug";
            command.Description = "Show the bug report window";
            command.Method = new MethodInvoker(ShowBug);
            Commands[command.Key] = command;

            command = new IPCCommand();
            command.Key = "/update";
            command.Description = "Check for updates";
            command.Method = new MethodInvoker(CheckForUpdates);
            Commands[command.Key] = command;

            command = new IPCCommand();
            command.Key = "/show";
            command.Description = "Make the application visible";
            command.Method = new MethodInvoker(ToggleTickerWindow);
            Commands[command.Key] = command;

            command = new IPCCommand();
            command.Key = "/togglePortfolio";
            command.Description = "Toggle the visibility of the portfolio view";
            command.Method = new MethodInvoker(TogglePortfolio);
            Commands[command.Key] = command;

            // The license check runs once, when the class is first used, so "/license" stays
            // registered or absent for the life of the process.
            if (!LicenseKey.IsUserLicensed())
            {
                command = new IPCCommand();
                command.Key = "/license";
                command.Description = "Show the license key window";
                command.Method = new MethodInvoker(ShowLicenseKey);
                Commands[command.Key] = command;
            }

            command = new IPCCommand();
            command.Key = "/about";
            command.Description = "Show the About window";
            command.Method = new MethodInvoker(ShowAbout);
            Commands[command.Key] = command;

            command = new IPCCommand();
            command.Key = "/exit";
            command.Description = "Shut down the application";
            command.Method = new MethodInvoker(Exit);
            Commands[command.Key] = command;
        }

        /// <summary>
        /// Must be set before HandleCommand is called, because every action dereferences it.
        /// </summary>
        public static ComponentManager ComponentManager
        {
            get { return _componentManager; }
            set { _componentManager = value; }
        }

        public static Dictionary<string, IPCCommand> Commands
        {
            get { return _ipcCommands; }
        }

        /// <summary>
        /// Signals the application to exit.
        /// </summary>
        private static void Exit()
        {
            // Both windows record their visibility before Application.Exit closes the message
            // loops.
            ComponentManager.Get<PortfolioViewController>().SaveWindowVisibility();
            ComponentManager.Get<TickerWindowController>().SaveWindowVisibility();
            System.Windows.Forms.Application.Exit();
        }

        /// <summary>
        /// Makes the stock selection window visible.
        /// </summary>
        private static void ShowEquityWindow()
        {
            ComponentManager.Get<StocksWindowController>().Visible = true;
        }

        private static void ShowBug()
        {
            ComponentManager.Get<BugReportWindowController>().Visible = true;
        }

        private static void CheckForUpdates()
        {
            ComponentManager.Get<UpdateManager>().CheckForUpdates();
        }

        private static void ShowAbout()
        {
            ComponentManager.Get<AboutWindowController>().Visible = true;
        }

        private static void ShowLicenseKey()
        {
            ComponentManager.Get<LicenseKeyWindowController>().Visible = true;
        }

        private static void ToggleTickerWindow()
        {
            // Reads the current visibility and writes its inverse, so "/show" hides the ticker
            // window if it is already visible.
            ComponentManager.Get<TickerWindowController>().Visible = 
                !ComponentManager.Get<TickerWindowController>().Visible;
        }

        private static void TogglePortfolio()
        {
            ComponentManager.Get<PortfolioViewController>().Visible =
                !ComponentManager.Get<PortfolioViewController>().Visible;
        }

        private static void ShowOptions()
        {
            ComponentManager.Get<OptionsWindowController>().Visible = true;
        }

        /// <summary>
        /// Handles the input command, which should be a well formed command string.
        /// E.G. /exit /show /options
        /// </summary>
        /// <param name="commandKey">command key</param>
        public void HandleCommand(string commandKey)
        {
            // Unknown keys are ignored without any error. BeginInvoke returns at once, so the
            // caller does not wait for the action, and any exception from it is raised on the
            // control's thread rather than here.
            if (Commands.ContainsKey(commandKey))
            {
                // Cross thread handling
                _control.BeginInvoke(
                    new MethodInvoker(
                        delegate()
                        {
                            // Invoke the method.
                            Commands[commandKey].Method();
                        }
                    )
                ); // End BeginInvoke
            }
        }

        #region IComponent Members

        public void Dispose()
        {

        }

        #endregion
    }
}
