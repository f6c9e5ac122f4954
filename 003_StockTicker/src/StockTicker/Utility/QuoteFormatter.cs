/*
 * Turns a Quote into an ordered list of TickerSymbol entries, one for each token in a format
 * string such as "$symbol$price$direction". The constructor checks the format once and keeps it in
 * mFormat. Each Format call goes through FormatQuote, which splits that format again with Tokens
 * and hands each token to the matching Format* method, adding only non-null results in token
 * order. A quote whose status is BadSymbol or NetworkError yields one error entry instead of its
 * tokens.
 */
using System;
using System.Collections.Generic;
using NLog;

namespace StockTicker.Utility
{
    /// <summary>
    /// Formats the data in a <see cref="Quote"/> according to a set of formatting tokens.
    /// </summary>
    public class QuoteFormatter
    {
        private static Logger logger = LogManager.GetCurrentClassLogger();

        /// <summary>
        /// Each token starts with '$' and contains no other '$', which lets Tokens cut a format at
        /// every '$' and get whole tokens back.
        /// </summary>
        public static readonly string Symbol;
        public static readonly string CompanyName;
        public static readonly string Price;
        public static readonly string Volume;
        public static readonly string PercentChange;
        public static readonly string AmountChange;
        public static readonly string Direction;
        public static readonly string Note;
        public static readonly string DefaultFormat;
        public static readonly string TabDelimiter;
        public static readonly string PipeDelimiter;
        /// <summary>
        /// Either DefaultFormat or a string the constructor has checked; FormatQuote splits it
        /// again on every call.
        /// </summary>
        private string mFormat;

        /// <summary>
        /// Creates a QuoteFormatter using the <see cref="DefaultFormat"/>.
        /// </summary>
        public QuoteFormatter()
        {
            mFormat = DefaultFormat;
        }

        /// <summary>
        /// Creates a new instance using the specified format.
        /// </summary>
        /// <param name="formatSpecifier">The order in which to 
        /// add formatter fields must be specified by passing the 
        /// Formatter constants in the right order.</param>
        public QuoteFormatter(string formatSpecifier)
        {
            if (formatSpecifier == null)
                throw new ArgumentNullException("Incorrect format specifier.");
            // Each piece of the split format must equal one token exactly, so text before the
            // first '$' throws, and so does a piece with anything after its token, such as
            // "$symbol\t" from "$symbol\t$price". An empty format yields no pieces and is
            // accepted.
            foreach (string s in Tokens(formatSpecifier))
            {
                if (s != Symbol && s != Price && s != Volume
                    && s != PercentChange && s != AmountChange 
                    && s != CompanyName && s != Direction
                    && s != Note)
                    throw new ArgumentOutOfRangeException("Incorrect format specifier.");
            }
            // Replace all newline \n with newline boundaries
            if (formatSpecifier.StartsWith("\n"))
                formatSpecifier = formatSpecifier.Replace("\n", "\r\n");
            mFormat = formatSpecifier;
        }

        /// <summary>
        /// Runs once before the class is first used and fills the readonly tokens that the
        /// constructors and FormatQuote compare against.
        /// </summary>
        static QuoteFormatter()
        {
            Symbol = "$symbol";
            CompanyName = "$name";
            Price = "$price";
            Volume = "$volume";
            PercentChange = "$percent";
            AmountChange = "$amount";
            Direction = "$direction";
            Note = "$note";
            TabDelimiter = "\t";
            PipeDelimiter = "|";
            // With the values above this is
            // "$symbol$name$price$direction$volume$percent$amount$note", which Tokens splits back
            // into the eight tokens in this order.
            DefaultFormat = String.Format("{0}{1}{2}{3}{4}{5}{6}{7}", 
                Symbol, CompanyName, Price, Direction, Volume, PercentChange, AmountChange, Note);
        }

        /// <summary>
        /// Formats the specified quote with the assigned format.
        /// </summary>
        /// <param name="quote">The quote.</param>
        /// <returns>Returns the formatted <see cref="Quote"/> in the form
        /// of a <see cref="List<TickerSymbol>"/></returns>
        public List<TickerSymbol> Format(Quote quote)
        {
            if (quote == null) throw new ArgumentNullException("Quote cannot be null.");

            // A new list for each call, which FormatQuote appends to: one entry for each token
            // that gives a value, or a single error entry.
            List<TickerSymbol> formattedArray = new List<TickerSymbol>();
            FormatQuote(quote, formattedArray);
            return formattedArray;
        }

        /// <summary>
        /// Formats multiple quotes with the assigned format.
        /// </summary>
        /// <param name="quotes">The quotes.</param>
        /// <returns>Returns a <see cref="List<TickerSymbol>"/> containing the channelized and formatted quotes</returns>
        public List<TickerSymbol> Format(List<Quote> quotes)
        {
            if (quotes == null) throw new ArgumentNullException("Quotes cannot be null.");

            List<TickerSymbol> formattedArray = new List<TickerSymbol>();
            // All quotes share one list, with each quote's entries following the previous quote's.
            // FormatQuote sets the Quote field on token entries but not on error entries.
            foreach (Quote quote in quotes)
            {
                FormatQuote(quote, formattedArray);
            }
            return formattedArray;
        }

        /// <summary>
        /// Performs the actual formatting-- enumerates the stored format specifier,
        /// and call the associated method on each format specifier
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="formattedArray"></param>
        private void FormatQuote(Quote quote, List<TickerSymbol> formattedArray)
        {
            // An error status replaces the whole format: one Error entry with no Quote attached,
            // and no token is formatted.
            if (quote.Status == QuoteStatus.BadSymbol)
            {
                TickerSymbol symbol = new TickerSymbol("BAD SYMBOL: " + quote.Symbol + " on " + quote.Exchange.ToString());
                symbol.TickType = TickType.Error;
                formattedArray.Add(symbol);
                return;
            }
            if (quote.Status == QuoteStatus.NetworkError)
            {
                TickerSymbol symbol = new TickerSymbol("Network error");
                symbol.TickType = TickType.Error;
                formattedArray.Add(symbol);
                return;
            }

            foreach (string s in Tokens(mFormat))
            {
                TickerSymbol formatted = null;

                if (s.Equals(QuoteFormatter.Symbol))
                {
                    formatted = FormatSymbol(quote);
                }
                else if (s.Equals(QuoteFormatter.Price))
                {
                    formatted = FormatPrice(quote);
                }
                else if (s.Equals(QuoteFormatter.Volume))
                {
                    // A quote without volume gets no volume entry, which also keeps the cast in
                    // FormatVolume from running on null.
                    if (quote.Volume != null)
                        formatted = FormatVolume(quote);
                }
                else if (s.Equals(QuoteFormatter.PercentChange))
                {
                    formatted = FormatPercentChange(quote);
                }
                else if (s.Equals(QuoteFormatter.AmountChange))
                {
                    formatted = FormatAmountChange(quote);
                }
                else if (s.Equals(QuoteFormatter.CompanyName))
                {
                    formatted = FormatName(quote);
                }
                else if (s.Equals(QuoteFormatter.Direction))
                {
                    formatted = FormatDirection(quote);
                }
                else if (s.Equals(QuoteFormatter.Note))
                {
                    formatted = FormatNote(quote);
                }
                // An empty name or note, or a missing volume, leaves formatted null, so that token
                // adds nothing. A repeated token in the format adds its entry again.
                if (formatted != null)
                {
                    formatted.Quote = quote;
                    formattedArray.Add(formatted);
                }
            }
        }

        /// <summary>
        /// The pieces of a format string: each token starts with '$', and any text before the first
        /// one is a piece of its own.
        /// </summary>
        private static IEnumerable<string> Tokens(string format)
        {
            // The lookahead splits just before each '$' without removing it, so "$symbol$price"
            // gives "", "$symbol" and "$price", and the empty leading piece is dropped below.
            foreach (string piece in System.Text.RegularExpressions.Regex.Split(format, @"(?=\$)"))
            {
                if (piece.Length > 0)
                    yield return piece;
            }
        }

        /// <summary>
        /// The entry carries only a tick type from the sign of Change: Up above 0, Down below 0 and
        /// NoChange at exactly 0. It gets no text here.
        /// </summary>
        private TickerSymbol FormatDirection(Quote quote)
        {
            if (quote.Change > 0)
            {
                TickerSymbol up = new TickerSymbol();
                up.TickType = TickType.Up;
                return up;
            }
            else if (quote.Change < 0)
            {
                TickerSymbol down = new TickerSymbol();
                down.TickType = TickType.Down;
                return down;
            }
            else
            {
                TickerSymbol noChange = new TickerSymbol();
                noChange.TickType = TickType.NoChange;
                return noChange;
            }
        }

        public TickerSymbol FormatSymbol(Quote quote)
        {
            return new TickerSymbol(quote.Symbol);
        }

        public TickerSymbol FormatName(Quote quote)
        {
            // FormatQuote takes null as the signal to skip the token, so a quote without a name
            // adds no entry.
            if (String.IsNullOrEmpty(quote.Name)) return null;
            return new TickerSymbol(quote.Name);
        }

        public TickerSymbol FormatPrice(Quote quote)
        {
            // Shown with group separators and two decimals, so 1234.5 becomes "1,234.50". Only a
            // magnitude from 0.000001 up to 0.01 keeps more decimals.
            return new TickerSymbol(StringUtils.GetFormattedNumber(quote.Price));
        }

        public TickerSymbol FormatVolume(Quote quote)
        {
            // The cast throws if Volume is null. FormatQuote checks for null before calling this.
            return new TickerSymbol(StringUtils.GetFormattedNumber((long)quote.Volume));
        }

        public TickerSymbol FormatPercentChange(Quote quote)
        {
            TickerSymbol symbol = new TickerSymbol();
            // The text is the raw double plus "%", written in the current culture's default number
            // form, so 1.5 gives "1.5%" and 0 gives "0%". The tick type follows the sign of
            // PercentChange, not of Change.
            if (quote.PercentChange > 0)
            {
                symbol.Text = quote.PercentChange + "%";
                symbol.TickType = TickType.Up;
            }
            else if (quote.PercentChange < 0)
            {
                symbol.Text = quote.PercentChange + "%";
                symbol.TickType = TickType.Down;
            }
            else
            {
                symbol.Text = quote.PercentChange + "%";
                symbol.TickType = TickType.NoChange;
            }
            return symbol;
        }

        public TickerSymbol FormatAmountChange(Quote quote)
        {
            TickerSymbol symbol = new TickerSymbol();
            // Uses the same sign test on Change as FormatDirection, and GetFormattedNumber turns
            // -0.5 into "-0.50" and 0 into "0.00".
            if (quote.Change > 0)
            {
                symbol.Text = StringUtils.GetFormattedNumber(quote.Change);
                symbol.TickType = TickType.Up;
            }
            else if (quote.Change < 0)
            {
                symbol.Text = StringUtils.GetFormattedNumber(quote.Change);
                symbol.TickType = TickType.Down;
            }
            else
            {
                symbol.Text = StringUtils.GetFormattedNumber(quote.Change);
                symbol.TickType = TickType.NoChange;
            }
            return symbol;
        }

        public TickerSymbol FormatNote(Quote quote)
        {
            // As with the name, an empty note returns null so that FormatQuote adds nothing for
            // it.
            if (String.IsNullOrEmpty(quote.Note)) return null;
            else return new TickerSymbol(quote.Note);
        }
    }
}
