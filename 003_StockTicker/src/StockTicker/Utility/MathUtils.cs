using System;

namespace StockTicker.Utility
{
    /// <summary>
    /// Contains static methods that compute various mathematical function 
    /// results.
    /// </summary>
    public class MathUtils
    {
        /// <summary>
        /// Clamps the specified value.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <param name="min">The min.</param>
        /// <param name="max">The max.</param>
        /// <returns>Returns the clamped value.</returns>
        public static T Clamp<T>(T value, T min, T max) where T : IComparable
        {
            // Values equal to min or max are returned unchanged.
            if (value.CompareTo(min) < 0)
                return min;
            else if (value.CompareTo(max) > 0)
                return max;
            else
                return value;
        }
    }
}
