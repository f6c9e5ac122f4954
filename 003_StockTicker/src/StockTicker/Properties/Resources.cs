using System.Drawing;
using System.Resources;

namespace StockTicker.Properties
{
    /// <summary>
    /// The library's images, from Resources.resx.
    /// </summary>
    internal static class Resources
    {
        private static readonly ResourceManager resourceManager =
            new ResourceManager("StockTicker.Properties.Resources", typeof(Resources).Assembly);

        internal static Bitmap MoveUp { get { return (Bitmap)resourceManager.GetObject("MoveUp"); } }

        internal static Bitmap MoveDown { get { return (Bitmap)resourceManager.GetObject("MoveDown"); } }

        internal static Bitmap Logo { get { return (Bitmap)resourceManager.GetObject("Logo"); } }

        internal static Bitmap ErrorIcon { get { return (Bitmap)resourceManager.GetObject("ErrorIcon"); } }
    }
}
