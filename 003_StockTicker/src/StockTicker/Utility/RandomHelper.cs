/*
 * Returns a random double between min and max, rounded to 0, 1 or 2 decimal places, with that
 * count also drawn from the same Random.
 */
using System;

namespace StockTicker.Utility
{
    public class RandomHelper
    {
        public static double NextDouble(Random r, double min, double max)
        {
            if (min > max) throw new ArgumentOutOfRangeException("min cannot be greater than max");
            double value = r.NextDouble() * Math.Abs(max - min);
            value += min;
            return Math.Round(value, r.Next(3));
        }
    }
}
