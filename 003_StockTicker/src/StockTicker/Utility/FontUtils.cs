using System.Drawing;

namespace StockTicker.Utility
{
    public static class FontUtils
    {
        /// <summary>
        /// The font of that face and size, or the default face at that size where the face is not
        /// installed.
        /// </summary>
        public static Font GetValidFont(string faceName, int size)
        {
            foreach (FontFamily family in FontFamily.Families)
            {
                if (family.Name == faceName)
                    return new Font(family, size);
            }
            return new Font(FontFamily.GenericSansSerif, size);
        }
    }
}
