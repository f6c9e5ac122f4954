/*
 * Turns starting with Windows on or off for the current user by adding or removing a value under
 * the Run key in HKEY_CURRENT_USER. The value is named by ProductInfo.GetName() and holds the path
 * of the running executable. Add and Remove check StartupRegistryKeyExists first, so a repeated
 * call only logs and returns. Errors while writing or deleting the value are logged rather than
 * thrown.
 */
using System;
using System.Reflection;
using Microsoft.Win32;
using NLog;

namespace StockTicker.Utility
{
    public class RegistryUtils
    {
        private static readonly string STARTUP_REGISTRY_PATH = @"SOFTWARE\Microsoft\Windows\CurrentVersion\Run";
        private static Logger logger = LogManager.GetCurrentClassLogger();

        public static void AddStartupRegistryKey()
        {
            logger.Info("Adding startup registry key");

            // If we already have the key, we don't need to add it again
            if (StartupRegistryKeyExists())
            {
                logger.Info("Startup registry key already exists");
                return;
            }

            // Open the startup key
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(STARTUP_REGISTRY_PATH))
            {
                try
                {
                    // Point the value at this application
                    key.SetValue(GetRegistryName(), GetApplicationLocation());
                    logger.Info("Startup registry key added");
                }
                catch (Exception ex)
                {
                    logger.ErrorException("Error while adding startup registry key", ex);
                }
            }
        }

        public static void RemoveStartupRegistryKey()
        {
            logger.Info("Removing startup registry key");

            if (!StartupRegistryKeyExists())
            {
                logger.Info("Startup registry key doesnt exist");
                return;
            }

            // Open the startup key
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(STARTUP_REGISTRY_PATH, true))
            {
                try
                {
                    key.DeleteValue(GetRegistryName());
                    logger.Info("Startup registry key removed");
                }
                catch (Exception ex)
                {
                    logger.ErrorException("Error while removing startup registry key", ex);
                }
            }
        }

        public static bool StartupRegistryKeyExists()
        {
            // Opened read-only. A missing key gives null and counts as no entry, and so does a
            // missing value.
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(STARTUP_REGISTRY_PATH))
            {
                if (key == null)
                    return false;
                if (key.GetValue(GetRegistryName()) == null)
                    return false;
                else
                    return true;
            }
        }

        private static string GetRegistryName()
        {
            return ProductInfo.GetName();
        }

        /// <summary>
        /// GetEntryAssembly returns null when the process was started from unmanaged code, so the
        /// assembly holding this class serves as the fallback path.
        /// </summary>
        private static string GetApplicationLocation()
        {
            // Use the entry assembly's location when there is one.
            if (Assembly.GetEntryAssembly() != null)
                return Assembly.GetEntryAssembly().Location;
            // Otherwise, use this assembly's location.
            else
                return Assembly.GetExecutingAssembly().Location;
        }
    }
}
