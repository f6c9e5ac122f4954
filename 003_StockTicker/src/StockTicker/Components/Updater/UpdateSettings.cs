/*
 * Holds when and how often update checks run, and when the last check happened. It has a copying
 * constructor and field-by-field equality, so two instances can be compared.
 */
using System;

namespace StockTicker.Components.Updater
{
    public class UpdateSettings
    {
        public WhenToCheckForUpdates When;
        public int Days;
        public DateTime LastCheckDate;

        /// <summary>
        /// New settings start with checks off and a one-day interval. LastCheckDate keeps the
        /// default DateTime value.
        /// </summary>
        public UpdateSettings()
        {
            When = WhenToCheckForUpdates.Off;
            Days = 1;
        }

        public UpdateSettings(UpdateSettings settings)
        {
            When = settings.When;
            Days = settings.Days;
            LastCheckDate = settings.LastCheckDate;
        }

        public override bool Equals(object obj)
        {
            if (obj == this) { return true; }

            var us = obj as UpdateSettings;
            if (us == null) { return false; }

            return Days == us.Days && When == us.When && LastCheckDate == us.LastCheckDate;
        }
    }
}
