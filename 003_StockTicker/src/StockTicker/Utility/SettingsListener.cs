/*
 * Keeps the startup registry entry in step with the start-with-Windows setting. The constructor
 * subscribes to the settings' change event, and each change that names this key adds or removes
 * the entry. Dispose unsubscribes.
 */
using System;
using System.Collections.Generic;

namespace StockTicker.Utility
{
    /// <summary>
    /// Carries out the settings that act outside the program: start with Windows (the Run registry
    /// value).
    /// </summary>
    public class SettingsListener : IDisposable
    {
        public static string StartWhenWindowsStartsSetting = "General:StartWhenWindowsStarts";

        private readonly Settings settings;

        public SettingsListener(Settings settings)
        {
            this.settings = settings;
            settings.SettingChanged += settings_SettingChanged;
        }

        private void settings_SettingChanged(object sender, List<string> names)
        {
            // A change that does not name this key returns at once, so unrelated settings never
            // touch the registry.
            if (!names.Contains(StartWhenWindowsStartsSetting))
                return;
            if (settings.Get<bool>(StartWhenWindowsStartsSetting))
                RegistryUtils.AddStartupRegistryKey();
            else
                RegistryUtils.RemoveStartupRegistryKey();
        }

        public void Dispose()
        {
            // Without this, the settings object would go on holding and calling this listener
            // after it is disposed.
            settings.SettingChanged -= settings_SettingChanged;
        }
    }
}
