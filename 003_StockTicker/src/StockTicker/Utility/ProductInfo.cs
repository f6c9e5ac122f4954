using System;
using System.Collections.Generic;
using System.IO;

namespace StockTicker.Utility
{
    /// <summary>
    /// The product's facts, read from ProductInfo.dat: one "Key=Value" per line; blank lines and
    /// lines starting with '#' are skipped.
    /// </summary>
    public static class ProductInfo
    {
        private static Dictionary<string, string> values = new Dictionary<string, string>();

        public static void LoadProductInfo(string path)
        {
            var loaded = new Dictionary<string, string>();
            foreach (string line in File.ReadAllLines(path))
            {
                int separator = line.IndexOf('=');
                if (line.Trim().Length == 0 || line.TrimStart().StartsWith("#") || separator < 0)
                    continue;
                loaded[line.Substring(0, separator).Trim()] = line.Substring(separator + 1).Trim();
            }
            values = loaded;
        }

        public static string GetName() { return Get("Name"); }

        public static Version GetVersion() { return new Version(Get("Version")); }

        public static string GetCompany() { return Get("Company"); }

        public static string GetCompanyUrl() { return Get("CompanyUrl"); }

        public static string GetProductCode() { return Get("ProductCode"); }

        public static string GetBugReportUrl() { return Get("BugReportUrl"); }

        public static string GetAutoUpdateUrl() { return Get("AutoUpdateUrl"); }

        /// <summary>
        /// The public key (RSA, as .NET's XML RSAKeyValue) that license keys are verified against.
        /// </summary>
        public static string GetLicensePublicKey() { return Get("LicensePublicKey"); }

        /// <summary>
        /// The evaluation limit while the user is unlicensed; no limit once licensed.
        /// </summary>
        public static int GetMaxNumberOfSymbols()
        {
            return LicenseKey.IsUserLicensed() ? int.MaxValue : int.Parse(Get("EvaluationSymbols"));
        }

        private static string Get(string key)
        {
            string value;
            return values.TryGetValue(key, out value) ? value : string.Empty;
        }
    }
}
