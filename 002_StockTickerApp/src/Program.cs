/*
 * Starts the tray-based stock ticker. With command-line arguments it hands them to an argument
 * handler and returns. Otherwise it enforces a single instance, configures logging, loads
 * settings, builds components in dependency order through one shared component manager, starts
 * quote retrieval and runs a message loop with no main form. The remaining components are created
 * on the first idle event, and that handler then unhooks itself. When the session ends or the loop
 * exits, components are disposed, settings are saved and the single-instance guard is released.
 */
using System;
using System.Reflection;
using System.IO;
using System.Windows.Forms;
using NLog;

using StockTicker;
using StockTicker.Utility;
using StockTicker.Components;
using StockTicker.Components.IPCService;
using StockTicker.Components.Notification;
using StockTicker.Components.Portfolios;
using StockTicker.Components.QuoteRetriever;
using StockTicker.Components.Updater;
using StockTicker.Components.BugReporter;
using StockTicker.UI;

namespace StockTickerApp
{
	static class Program
	{
		/// <summary>
		/// Shared with the SessionEnding and Idle handlers, which are subscribed only after Main
		/// has assigned all three.
		/// </summary>
		static private Settings settings = null;
		static private ComponentManager componentManager = null;
		static private SettingsListener settingsListener = null;

		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		[STAThread]
		static void Main(string[] arguments)
		{
			// Any argument makes this run a one-shot command that returns before UI, logging or
			// single-instance setup.
			if (arguments != null && arguments.Length > 0)
			{
				ArgumentHandler argumentHandler = new ArgumentHandler(arguments);
				argumentHandler.HandleArguments();

				return;
			}
		
			Application.EnableVisualStyles();
			Application.SetCompatibleTextRenderingDefault(false);

			Globals.IsApplicationRunning = true;

			// Hooked before logging is configured, so the handler checks loggingConfigured before
			// it logs.
			AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(CurrentDomain_UnhandledException);

			// ProductInfo.dat is looked up in the assembly's directory, not the current working
			// directory.
			String startupPath = Assembly.GetExecutingAssembly().Location;
			startupPath = Path.GetDirectoryName(startupPath);
			ProductInfo.LoadProductInfo(Path.Combine(startupPath, "ProductInfo.dat"));

			// Returns when another instance already runs; nothing has been logged or created yet.
			if (SingleInstance.Instance.EnsureOnlyOneInstance() == false)
			{
				return;
			}

			// Initialize logger first:
			Logging.ConfigureLogging(true, true);
			// Read by CurrentDomain_UnhandledException to decide whether it can log.
			loggingConfigured = true;

			logger.Info("Starting " + ProductInfo.GetName() + " " + ProductInfo.GetVersion());
			logger.Info(" OS: " + Environment.OSVersion);
			logger.Info(" .NET Framework: " + Environment.Version);

			settings = new Settings(Settings.SettingsFileName);
			// Kept so that a failed load on a non-first run can be reported and the main windows
			// shown below.
			Boolean settingsLoaded = settings.LoadFromFile();
		
			settingsListener = new SettingsListener(settings);

			componentManager = new ComponentManager(settings);

			// Order matters: Notifier must exist before PortfolioManager, which receives it
			// through Get.
			componentManager.Create<Notifier>();
			componentManager.Create<SystemTrayIcon>(settings, componentManager);
			componentManager.Create<PortfolioManager>(settings, componentManager.Get<Notifier>());

			// Setup stuff for IPC handling:
			IPCCommandManager.ComponentManager = componentManager;

			if (JumpList.UseJumpLists())
			{
				componentManager.Create<IPCService>(componentManager);
			}
		
			// First, load up the user's current portfolio list.
			PortfolioManager portfolioManager = componentManager.Get<PortfolioManager>();
			// Portfolios are loaded before the quote retriever is created and started.
			portfolioManager.Load();

			componentManager.Create<QuoteRetriever>(settings, componentManager);

			// Create most UI components so that QuoteUpdated events get trapped (otherwise the main window can't show
			// quotes until the user opens an independent UI window).
			componentManager.Create<TickerWindowController>(settings, componentManager);
			componentManager.Create<PortfolioViewController>(settings, componentManager);
			componentManager.Create<StocksWindowController>(settings, componentManager);

			// Started only after the window controllers exist, so their QuoteUpdated handlers are
			// already attached.
			componentManager.Get<QuoteRetriever>().Start();
		
			// Process all pending messages and create child tray icons right away:
			Application.DoEvents();
			// Subscribed after DoEvents, so the deferred setup runs once the loop started by
			// Application.Run first goes idle.
			Application.Idle += new EventHandler(Application_Idle);

			if (settings.FirstRun)
			{
				// Setup users that are running the application for the first time:
				componentManager.Get<PortfolioViewController>().Visible = true;
				componentManager.Get<TickerWindowController>().Visible = true;
			}
			else
			{
				// A non-first run with unreadable settings gets a notification, and both windows
				// are shown so the app is not left hidden in the tray.
				if (!settingsLoaded)
				{
					componentManager.Get<Notifier>().FireNotification(null, "Unable to load settings file.");

					componentManager.Get<PortfolioViewController>().Visible = true;
					componentManager.Get<TickerWindowController>().Visible = true;
				}
			}

			Microsoft.Win32.SystemEvents.SessionEnding +=
				new Microsoft.Win32.SessionEndingEventHandler(SystemEvents_SessionEnding);

			// Runs without a form and returns only after Application.Exit, for example from
			// SystemEvents_SessionEnding.
			Application.Run();
			
			logger.Info("Shutting down StockTicker");
			
			// Many threads can be blocking this call return (particularly if there are modal dialogs
			// displayed):
			componentManager.Dispose();
			// Settings are saved only after components and the listener are disposed.
			settingsListener.Dispose();
			settings.SaveToFile();
			SingleInstance.Instance.Dispose();

			AppDomain.CurrentDomain.UnhandledException -= CurrentDomain_UnhandledException;

			logger.Info("Shutdown complete" + Environment.NewLine);
		}

		static void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
		{
			if (loggingConfigured == true)
			{
				// ExceptionObject need not be an Exception; in that case the cast yields null,
				// while the message box still shows its ToString.
				logger.ErrorException("Caught unhandled domain exception", (e.ExceptionObject as Exception));
			}

			MessageBox.Show(
				"Oops! An unexpected error has occurred. Please report this problem to Example Software:\r\n\r\n" + e.ExceptionObject.ToString(),
				"Unexpected Error!",
				MessageBoxButtons.OK,
				MessageBoxIcon.Error
			);
		}

		static private void SystemEvents_SessionEnding(object sender, Microsoft.Win32.SessionEndingEventArgs e)
		{
			// We have to explicitly do this, otherwise the settings will get saved
			// to the lolocal directory instead of the roaming directory.
			logger.Info("Received SessionEnding event");

			// Window visibility is written into settings before they are saved below.
			componentManager.Get<PortfolioViewController>().SaveWindowVisibility();
			componentManager.Get<TickerWindowController>().SaveWindowVisibility();

			componentManager.Dispose();
			settingsListener.Dispose();

			settings.SaveToFile();

			SingleInstance.Instance.Dispose();

			// Exit makes Application.Run in Main return, so Main's own shutdown steps run after
			// this handler.
			Application.Exit();
		}

		static private void Application_Idle(object sender, EventArgs e)
		{
			// Setup child tray icons:
			componentManager.Create<UpdateManager>(settings, componentManager.Get<Notifier>());
			// The reference is kept so Start can be called once the window controllers are
			// created.
			UpdateManager updateManager = componentManager.Get<UpdateManager>();

			componentManager.Create<BugReportManager>(componentManager.Get<Notifier>(), new Network());

			componentManager.Create<BugReportWindowController>(settings, componentManager);
			componentManager.Create<UpdateWindowController>(settings, componentManager);
			componentManager.Create<AboutWindowController>(settings, componentManager);
			componentManager.Create<LicenseKeyWindowController>(settings, componentManager);

			updateManager.Start();

			componentManager.Create<OptionsWindowController>(settings, componentManager);

			if (settings.FirstRun)
			{
				componentManager.Create<WelcomeWindowController>(settings, componentManager);
				componentManager.Get<WelcomeWindowController>().Show();
			}

			// Idle fires whenever the queue empties; unsubscribing makes this setup run exactly
			// once.
			Application.Idle -= Application_Idle;
		}

		/// <summary>
		/// Used by Main and the handlers, but it only writes to configured targets once
		/// Logging.ConfigureLogging has run.
		/// </summary>
		private static Logger logger = LogManager.GetCurrentClassLogger();

		private static Boolean loggingConfigured = false;

	}
}
