using System.Net;

namespace StockTicker.Utility
{
    /// <summary>
    /// Plain HTTP through WebClient, so the system's proxy settings apply. Failures throw
    /// WebException.
    /// </summary>
    public class Network
    {
        public string GetWebPage(string url)
        {
            using (var client = new WebClient())
            {
                return client.DownloadString(url);
            }
        }

        /// <summary>
        /// Posts to the address with the query (which starts with '?') appended, and returns the
        /// server's reply.
        /// </summary>
        public string Post(string url, string query)
        {
            using (var client = new WebClient())
            {
                return client.UploadString(url + query, string.Empty);
            }
        }
    }
}
