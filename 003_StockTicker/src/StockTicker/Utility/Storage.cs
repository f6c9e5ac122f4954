/*
 * Reads and writes whole text files in a per-user folder under the local application data
 * directory, named from ProductInfo's company and product names. SaveToFile creates that folder on
 * demand, while LoadFromFile expects it to exist, so on a new machine a save must happen before a
 * load can succeed.
 */
using System;
using System.IO;

namespace StockTicker.Utility
{
    public class Storage
    {
        /// <summary>
        /// Save an arbitrary string to a file
        /// </summary>
        /// <param name="data"></param>
        /// <param name="fileName"></param>
        public static void SaveToFile(string data, string fileName)
        {
            if (data == null) throw new ArgumentNullException("Cannot save null string to file");
            if (fileName == null)
                throw new ArgumentNullException(@"File name cannot be null");
            if (fileName.Length == 0)
                throw new ArgumentException(@"File name cannot be null");


            createPathIfNonexistent();

            // File.Create truncates an existing file, so each save replaces the file's whole
            // content.
            using (FileStream stream = File.Create(GetStoragePath() + Path.DirectorySeparatorChar + fileName))
            {
                using (StreamWriter writer = new StreamWriter(stream))
                {
                    writer.Write(data);
                }
            }
        }

        /// <summary>
        /// Load an arbitrary string from a file
        /// </summary>
        /// <param name="fileName"></param>
        /// <returns></returns>
        public static string LoadFromFile(string fileName)
        {
            if (fileName == null)
                throw new ArgumentNullException(@"File name cannot be null");
            if (fileName.Length == 0)
                throw new ArgumentException(@"File name cannot be null");

            string path = GetStoragePath();
            
            // A missing folder throws FileNotFoundException here, and a missing file inside an
            // existing folder makes File.OpenRead throw the same exception type.
            if (Directory.Exists(path) == false)
            {
                    throw new FileNotFoundException("Could not find data file " + path + " to load.  It may not exist.");
            }

            using (FileStream stream = File.OpenRead(path + Path.DirectorySeparatorChar + fileName))
            {
                using (StreamReader reader = new StreamReader(stream))
                {
                    // StreamReader honours a byte order mark and otherwise reads UTF-8, the
                    // encoding StreamWriter uses by default when saving.
                    return reader.ReadToEnd();
                }
            }
        }

        /// <summary>
        /// Gets the path where our configuration settings are stored
        /// </summary>
        /// <returns></returns>
        public static string GetStoragePath()
        {
            String rootPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
            // The result has no trailing separator, so callers add one or use Path.Combine before
            // the file name. The log file and the settings files both live in this folder.
            return rootPath + Path.DirectorySeparatorChar + ProductInfo.GetCompany() + Path.DirectorySeparatorChar + ProductInfo.GetName();
        }

        private static void createPathIfNonexistent()
        {
            string path = GetStoragePath();
            if (Directory.Exists(path) == false)
            {
                Directory.CreateDirectory(path);
            }
        }
    }
}
