/*
 * Gathers a bug report's description, sender email, product version and OS description and formats
 * them as a URL query string. Version and OS are filled in at construction from ProductInfo and
 * Environment, while the caller supplies the other two.
 */
using System;
using StockTicker.Utility;

namespace StockTicker.Components.BugReporter
{
    public class BugReportData
    {
        private string _description;
        private string _from;
        private string _version;
        private string _os;

        public BugReportData()
        {
            // Description and email start as empty strings rather than null, because
            // Uri.EscapeDataString in QueryString throws ArgumentNullException on null.
            _description = string.Empty;
            _from = string.Empty;
            _version = ProductInfo.GetName() + @" v" + ProductInfo.GetVersion();
            // Joins the OS version and the runtime version, separated by ", .NET ".
            _os = Environment.OSVersion.ToString() + @", .NET " + Environment.Version.ToString();
        }

        public string Description
        {
            get { return _description; }
            set { _description = value; }
        }

        public string EmailAddress
        {
            get { return _from; }
            set { _from = value; }
        }

        public string Version
        {
            get { return _version; }
            set { _version = value; }
        }

        public string System
        {
            get { return _os; }
            set { _os = value; }
        }

        /// <summary>
        /// Each value is URL-encoded, so an '&amp;' or '=' inside it stays part of that value.
        /// </summary>
        public string QueryString
        {
            get
            {
                return "?email=" + Uri.EscapeDataString(EmailAddress) +
                    "&version=" + Uri.EscapeDataString(Version) +
                    "&description=" + Uri.EscapeDataString(Description) +
                    "&os=" + Uri.EscapeDataString(System);
            }
        }

    }
}
