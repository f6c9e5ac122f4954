using System;
using NLog;
using NLog.Config;
using NLog.Targets;

namespace StockTicker.Utility
{

    /// <summary>
    /// Builds and installs an NLog configuration that writes to a log file, to the console, or to
    /// both.
    /// </summary>
    public class Logging
    {
        public readonly static string LogFileName = "LogFile.txt";

	    /// <summary>
        /// Sets up NLog's logging configuration
	    /// </summary>
	    /// <param name="useFile">Determines whether logging to a file target is enabled.</param>
        /// <param name="useConsole">Determines whether logging to the console window is enabled</param>
	    public static void ConfigureLogging(bool useFile, bool useConsole)
	    {
		    // Create a configuration
		    var loggingConfiguration = new LoggingConfiguration();

            // With both flags false the configuration has no targets, so installing it turns all
            // logging off.
            if (useFile)
            {
			    // Create a file target, and configure its formatting
			    var fileTarget = new FileTarget();
			    // The log goes in the same per-user folder that Storage.GetStoragePath uses for
			    // settings, named after company and product.
			    fileTarget.FileName = System.IO.Path.Combine(Storage.GetStoragePath(), LogFileName);
			    // Timestamps are in UTC. The colons in the format are escaped so NLog does not
			    // read them as layout option separators.
			    fileTarget.Layout = @"${date:universalTime=true:format=yyyy-MM-dd HH\:mm\:ss} ${logger} ${callsite}:${level}: ${message}";
			    loggingConfiguration.AddTarget("logfile", fileTarget);
			    
			    // Rule for logging to file
			    var fileLoggingRule = new LoggingRule("*", LogLevel.Trace, fileTarget);
			    loggingConfiguration.LoggingRules.Add(fileLoggingRule);
		    }

            if (useConsole)
            {
			    // Logging to Console window
			    var consoleTarget = new ConsoleTarget();
                consoleTarget.Layout = @"${date:universalTime=true:format=yyyy-MM-dd HH\:mm\:ss} ${logger} ${callsite}:${level}: ${message}";
                loggingConfiguration.AddTarget("console", consoleTarget);

                // Rule for logging to console window
                var consoleLoggingRule = new LoggingRule("*", LogLevel.Trace, consoleTarget);
                loggingConfiguration.LoggingRules.Add(consoleLoggingRule);
            }

            // Set the configuration
            LogManager.Configuration = loggingConfiguration;
	    }
    }
}
