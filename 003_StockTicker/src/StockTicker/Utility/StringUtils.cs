using System;
using System.Globalization;
using System.Text.RegularExpressions;

namespace StockTicker.Utility
{
    public class StringUtils
    {
        public static string MakeNotNull(string s)
        {
            if (s == null)
                return string.Empty;
            else
                return s;
        }

        /// <summary>
        /// Adds thousands separators, for example 1234567 gives "1,234,567". Zero gives "0".
        /// </summary>
        public static string GetFormattedNumber(long value)
        {
            return value.ToString(@"#,###,###,##0");
        }

        public static string GetFormattedNumber(double value)
        {
            string s = string.Empty;
            // Values of magnitude above 0.01, or below 0.000001 including zero, use two decimals,
            // for example 1234.5 gives "1,234.50".
            if (Math.Abs(value) > .01 || Math.Abs(value) < .000001)
            {
                s = value.ToString(@"#,###,###,##0.00");
            }
            else
            {
                // Small values keep all their decimals. For 0.005, the fraction text "0.005" minus
                // the leading "0." leaves 3 digits, so the result is rounded to 3 places: "0.005".
                // The text is fixed-point, as the default form writes 0.000005 as "5E-06".
                double fraction = value - (int)value;
                string fractionDigits = fraction.ToString("0.#####################");
                fractionDigits = fractionDigits.Substring(2, fractionDigits.Length - 2);
                s = Math.Round((decimal)value, fractionDigits.Length).ToString();
            }
            return s;
        }

        public static string[] SplitCSVString(string stringToSplit)
        {
            return stringToSplit.Split(',');
        }

        /// <summary>
        /// Determines whether the specified value is a price.
        /// </summary>
        /// <param name="value">The string value to check.</param>
        /// <returns>True if the value, without its currency symbol, parses as a number; otherwise, false.</returns>
        public static bool IsPrice(string value)
        {
            if (value == null)
                return false;
            value = StripPrice(value);
            Double number;
            // Parsing uses the invariant culture, while StripPrice removes the current culture's
            // currency symbol.
            return Double.TryParse(value, NumberStyles.Currency, CultureInfo.InvariantCulture, out number);
        }

        /// <summary>
        /// Removes the price component from the specified value and returns only the numeric text.
        /// </summary>
        /// <param name="value">A string that represents a monetary value. </param>
        /// <returns>A string that represents a numeric value. </returns>
        public static string StripPrice(string value)
        {
            System.Globalization.NumberFormatInfo info= System.Globalization.CultureInfo.CurrentCulture.NumberFormat;
            string currencySymbol = info.CurrencySymbol;
            // Only one symbol is removed, the leading one first. Surrounding spaces are kept.
            if (value.StartsWith(currencySymbol)) // Leading currency symbol
            {
                value = value.Substring(currencySymbol.Length, value.Length - currencySymbol.Length);
            }
            else if (value.EndsWith(currencySymbol)) // Following currency symbol
            {
                value = value.Substring(0, value.Length - currencySymbol.Length);
            }
            return value;
        }

        /// <summary>
        /// Removes the non-numeric components from the specified value and returns only the numeric value.
        /// </summary>
        /// <param name="value">A string that represents a monetary value. </param>
        /// <returns>A string that represents a numeric value. </returns>
        public static string GetNumber(string value)
        {
            if (value == null || value == String.Empty)
                return String.Empty;

            // Removes '$', '%', '^' and ',' anywhere in the text. Other characters, including
            // other currency symbols, remain.
            value = Regex.Replace(value, @"[$%^,]", String.Empty);
            return value;
        }

    }
}
