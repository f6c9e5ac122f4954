using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace StockTicker.Utility
{
    /// <summary>
    /// A license key is the maker's RSA signature (SHA-256, Base64) over "product code|name". It is
    /// verified against the public key in ProductInfo.dat; only the maker can make one.
    /// </summary>
    public static class LicenseKey
    {
        private static readonly string LicenseFileName = "License.dat";

        public static bool IsValidLicenseKey(string productCode, string key, string name)
        {
            if (string.IsNullOrEmpty(key) || name == null)
                return false;
            try
            {
                using (var rsa = new RSACryptoServiceProvider())
                {
                    rsa.FromXmlString(ProductInfo.GetLicensePublicKey());
                    return rsa.VerifyData(Encoding.UTF8.GetBytes(productCode + "|" + name.Trim()), "SHA256",
                                          Convert.FromBase64String(key.Trim()));
                }
            }
            catch (FormatException)
            {
                return false;
            }
            catch (CryptographicException)
            {
                return false;
            }
        }

        /// <summary>
        /// Stores the key and name in the per-user storage folder.
        /// </summary>
        public static void SaveLicenseKey(string key, string name)
        {
            Storage.SaveToFile(key.Trim() + Environment.NewLine + name.Trim(), LicenseFileName);
        }

        public static bool IsUserLicensed()
        {
            if (!File.Exists(Path.Combine(Storage.GetStoragePath(), LicenseFileName)))
                return false;
            string[] keyAndName = Storage.LoadFromFile(LicenseFileName).Split(new[] { Environment.NewLine }, StringSplitOptions.None);
            return keyAndName.Length == 2 && IsValidLicenseKey(ProductInfo.GetProductCode(), keyAndName[0], keyAndName[1]);
        }
    }
}
