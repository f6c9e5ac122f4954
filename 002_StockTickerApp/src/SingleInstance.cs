using System;
using System.IO;
using StockTicker.Utility;

namespace StockTicker
{
    /// <summary>
    /// Keeps a second copy of the program from running for the same user: the first instance
    /// holds a lock on a file in the per-user storage folder until it is disposed.
    /// </summary>
    public sealed class SingleInstance : IDisposable
    {
        private static readonly string LockFileName = "Instance.lock";

        private FileStream lockFile;

        public static SingleInstance Instance { get; } = new SingleInstance();

        private SingleInstance()
        {
        }

        /// <summary>
        /// True when this is the only instance; false when another one holds the lock.
        /// </summary>
        public bool EnsureOnlyOneInstance()
        {
            if (lockFile != null)
                return true;
            Directory.CreateDirectory(Storage.GetStoragePath());
            var file = new FileStream(Path.Combine(Storage.GetStoragePath(), LockFileName), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite);
            try
            {
                file.Lock(0, 1);
            }
            catch (IOException)
            {
                file.Dispose();
                return false;
            }
            lockFile = file;
            return true;
        }

        public void Dispose()
        {
            if (lockFile == null)
                return;
            lockFile.Unlock(0, 1);
            lockFile.Dispose();
            lockFile = null;
        }
    }
}
