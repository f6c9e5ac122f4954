/*
 * Shows a portfolio of stock quotes in a read-only grid and keeps its rows in step with each new
 * quote list. Setting Quotes first compares the new list with the old one by position and clears
 * every row when any symbol or exchange differs. UpdateGridRows then reuses or adds a row for each
 * quote, fills and colours its cells, tags the row with the quote and removes rows that no quote
 * claimed. The colour and font setters rerun the same update so that per-cell styles are
 * rewritten. Clicks on the Stocks button, and double-clicks on a good quote, are passed outward
 * through the StocksButtonClick and OnQuoteDoubleClicked events.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using StockTicker.Controls;
using Windows7.DesktopIntegration;
using StockTicker.Utility;
using NLog;

namespace StockTicker.UI
{
    public partial class PortfolioView : BaseForm
    {
        #region Fields

        // Logger

        private static Logger logger = LogManager.GetCurrentClassLogger();

        // Event Handlers

        private EventHandler stocksButtonClickEventHandler;
        /// <summary>
        /// Raised by grid_DoubleClick with the Quote itself as sender and EventArgs.Empty, so
        /// subscribers read the quote from the sender argument.
        /// </summary>
        private EventHandler onQuoteDoubleClicked;

        // Values

        public static readonly string ErrorColorSetting = "PortfolioView:ErrorColor";
        /// <summary>
        /// These are settings keys shared with the controller. The Columns value is a string that
        /// SetColumns scans for the QuoteFormatter column codes.
        /// </summary>
        public static readonly string ColumnsString = "PortfolioView:Columns";
        public static readonly string AlwaysOnTopSetting = "PortfolioView:AlwaysOnTop";
        public static readonly string ForegroundColorSetting = "PortfolioView:ForegroundColor";
        public static readonly string BackgroundColorSetting = "PortfolioView:BackgroundColor";
        public static readonly string FontSetting = "PortfolioView:Font";
        public static readonly string FontSizeSetting = "PortfolioView:FontSize";
        /// <summary>
        /// Concatenation of every column code that SetColumns checks, so this value turns on all
        /// seven columns.
        /// </summary>
        public static readonly string DefaultColumns =
            QuoteFormatter.Symbol + QuoteFormatter.CompanyName + QuoteFormatter.Price + QuoteFormatter.Volume +
            QuoteFormatter.PercentChange + QuoteFormatter.AmountChange + QuoteFormatter.Note;

        /// <summary>
        /// Maps a key built from symbol, exchange and list index to the grid row showing that
        /// quote, so a refresh of the same portfolio rewrites existing rows instead of adding new
        /// ones. An entry can outlive its row, so UpdateGridRows checks that a stored row is still
        /// in the grid before reusing it.
        /// </summary>
        private Dictionary<string, DataGridViewRow> rows = new Dictionary<string, DataGridViewRow>();
        private List<Quote> quotes = new List<Quote>();
        private DateTime time;

        /// <summary>
        /// Colour for the error text in the name cell. It is Color.Empty until GridErrorColor is
        /// set, and a cell style treats Color.Empty as unset, so the cell inherits its colour from
        /// the grid.
        /// </summary>
        private Color errorColor = Color.Empty;

        #endregion

        #region Constructor

        public PortfolioView()
        {
            // InitializeComponent must run first because it creates grid and the other controls
            // used below.
            InitializeComponent();

            // enable jump list features
            JumpList.InitializeAppId();

            // create our own default header cell style so we don't edit the primary copy of it
            // (I'm not sure if this is necessary but I'm leaving it here in case it is)
            grid.ColumnHeadersDefaultCellStyle = grid.ColumnHeadersDefaultCellStyle.Clone();
        }

        #endregion

        #region Events

        public event EventHandler StocksButtonClick
        {
            add
            {
                // Add and remove lock on the form so that concurrent subscribe and unsubscribe
                // calls do not lose a handler while the delegates are combined.
                lock (this)
                {
                    stocksButtonClickEventHandler += value;
                }
            }
            remove
            {
                lock (this)
                {
                    stocksButtonClickEventHandler -= value;
                }
            }
        }

        public event EventHandler OnQuoteDoubleClicked
        {
            add
            {
                lock (this)
                {
                    onQuoteDoubleClicked += value;
                }
            }
            remove
            {
                lock (this)
                {
                    onQuoteDoubleClicked -= value;
                }
            }
        }

        #endregion

        #region Properties

        public DateTime Time
        {
            set
            {
                time = value;
                // The h and tt specifiers give a 12-hour clock with a designator, e.g. "Retrieved
                // at: 3:05:09 PM" under a culture that uses PM.
                timeLabel.Text = "Retrieved at: " + time.ToString("h:mm:ss tt");
            }
        }

        public List<Quote> Quotes
        {
            set
            {
                // if the user switched portfolios, clear all the rows
                // we do our own check here because we plan to switch out the quotes list for the new one afterwards
                // therefore we need to do the old-versus-new check now
                if (DidPortfolioChange(value, quotes))
                {
                    // Rows are only ever appended, so reused rows would keep their old positions.
                    // Clearing both the map and the grid makes the grid order follow the new list.
                    rows.Clear();
                    grid.Rows.Clear();
                }

                // The old list is replaced only after the comparison above, because that
                // comparison needs both lists. The value must not be null, since its Count is read
                // there.
                quotes = value;
                UpdateGridRows();
            }
        }

        /// <summary>
        /// Returns true when the lists differ in length, or in symbol or exchange at any position.
        /// Prices and other fields are ignored. For example, [A, B] against [B, A] counts as a
        /// change, while the same two symbols with new prices does not, so the existing rows are
        /// kept.
        /// </summary>
        private bool DidPortfolioChange(List<Quote> quotes1, List<Quote> quotes2)
        {
            // if the number of symbols changed, definitely a change
            if (quotes1.Count != quotes2.Count)
            {
                return true;
            }

            // iterate through each quote and determine if we have the same symbol in the same place
            for (int i = 0; i < quotes1.Count; ++i)
            {
                if (quotes1[i].Symbol != quotes2[i].Symbol ||
                    quotes1[i].Exchange != quotes2[i].Exchange)
                {
                    return true;
                }
            }

            return false;
        }

        public Color GridErrorColor
        {
            set
            {
                errorColor = value;
                // Rerunning the update rewrites the name-cell colour of rows that already show an
                // error, because each cell holds its own copy of that colour.
                UpdateGridRows();
            }
        }

        public Color GridForeColor
        {
            set
            {
                // Ok rows copy the default fore colour into each cell's own style, so changing the
                // default alone would not recolour them. UpdateGridRows rewrites those copies.
                grid.DefaultCellStyle.ForeColor = value;
                UpdateGridRows();
            }
        }

        public Color GridBackColor
        {
            set
            {
                grid.DefaultCellStyle.BackColor = value;
                // BackgroundColor paints the part of the grid below the last row, which the cell
                // style does not reach.
                grid.BackgroundColor = value;
                UpdateGridRows();
            }
        }

        public Font GridFont
        {
            get
            {
                return grid.Font;
            }

            set
            {
                // The font goes to row cells only. Column headers keep the font from their own
                // cloned header style.
                grid.RowsDefaultCellStyle.Font = value;
                UpdateGridRows();
            }
        }

        #endregion

        #region GridView

        /// <summary>
        /// Walks quotes in order, finding or adding a row for each quote whose status is not
        /// NetworkError, then removes every grid row this pass did not reach. A NetworkError quote
        /// therefore loses its row until a later list brings it back with another status. For a
        /// status other than Ok, BadSymbol or BadExchange, the cells are left as they were: blank
        /// on a new row, or holding the old values on a reused one.
        /// </summary>
        private void UpdateGridRows()
        {
            // formatter
            QuoteFormatter formatter = new QuoteFormatter();

            // handled rows
            List<DataGridViewRow> handledRows = new List<DataGridViewRow>();

            // loop through all quotes
            foreach (Quote quote in quotes)
            {
                // if the status is fail there's no point to it
                if (quote.Status != QuoteStatus.NetworkError)
                {
                    // get key for the dictionary of rows
                    string key = quote.Symbol + quote.Exchange + quotes.IndexOf(quote);
                    // The key joins symbol, exchange and the index IndexOf finds. For example,
                    // MSFT on NASDAQ at position 0 gives "MSFTNASDAQ0".
                    DataGridViewRow row = null;

                    // see if there's a row for it
                    if (rows.ContainsKey(key))
                    {
                        // if the stored row is there, use it
                        if (grid.Rows.Contains(rows[key]))
                        {
                            row = rows[key];
                        }
                        // if it's not there, remove it and create a new one
                        else
                        {
                            // A stored row that is no longer in the grid, for example after the
                            // grid was cleared, is dropped here, and a fresh row is added below.
                            rows.Remove(key);
                        }
                    }

                    // create a row if there wasn't a stored row
                    if (row == null)
                    {
                        // New rows are appended at the end, so a new row's display position
                        // follows the order in which its quote is first seen.
                        int index = grid.Rows.Add();
                        row = grid.Rows[index];
                    }

                    if (quote.Status == QuoteStatus.Ok)
                    {
                        row.Cells[symbolColumn.Index].Value = formatter.FormatSymbol(quote).Text;
                        var name = formatter.FormatName(quote);
                        row.Cells[nameColumn.Index].Value = (name != null) ? name.Text : string.Empty;
                        row.Cells[priceColumn.Index].Value = formatter.FormatPrice(quote).Text;
                        row.Cells[percentChangeColumn.Index].Value = formatter.FormatPercentChange(quote).Text;
                        row.Cells[amountChangeColumn.Index].Value = formatter.FormatAmountChange(quote).Text;
                        row.Cells[volumeColumn.Index].Value = formatter.FormatVolume(quote).Text;
                        var note = formatter.FormatNote(quote);
                        row.Cells[noteColumn.Index].Value = (note != null) ? note.Text : string.Empty;

                        // colors
                        if (quote.PercentChange > 0)
                        {
                            // Price and both change cells turn green on a rise, red on a fall, and
                            // take the grid default when PercentChange is exactly zero. The colour
                            // is written on every pass, so a row that moves from a rise to a fall
                            // is recoloured.
                            row.Cells[priceColumn.Index].Style.ForeColor = Color.Green;
                            row.Cells[percentChangeColumn.Index].Style.ForeColor = Color.Green;
                            row.Cells[amountChangeColumn.Index].Style.ForeColor = Color.Green;
                        }
                        else if (quote.PercentChange < 0)
                        {
                            row.Cells[priceColumn.Index].Style.ForeColor = Color.Red;
                            row.Cells[percentChangeColumn.Index].Style.ForeColor = Color.Red;
                            row.Cells[amountChangeColumn.Index].Style.ForeColor = Color.Red;
                        }
                        else
                        {
                            row.Cells[priceColumn.Index].Style.ForeColor = grid.DefaultCellStyle.ForeColor;
                            row.Cells[percentChangeColumn.Index].Style.ForeColor = grid.DefaultCellStyle.ForeColor;
                            row.Cells[amountChangeColumn.Index].Style.ForeColor = grid.DefaultCellStyle.ForeColor;
                        }

                        // These cells are reset to the default colour because a row reused after
                        // an error may still hold the error colour in its name cell.
                        row.Cells[nameColumn.Index].Style.ForeColor = grid.DefaultCellStyle.ForeColor;
                        row.Cells[symbolColumn.Index].Style.ForeColor = grid.DefaultCellStyle.ForeColor;
                        row.Cells[volumeColumn.Index].Style.ForeColor = grid.DefaultCellStyle.ForeColor;
                        row.Cells[noteColumn.Index].Style.ForeColor = grid.DefaultCellStyle.ForeColor;
                    }
                    // errors
                    else if (quote.Status == QuoteStatus.BadSymbol || quote.Status == QuoteStatus.BadExchange)
                    {
                        // Only the symbol and a message remain. The other cells are emptied so
                        // that values from an earlier Ok quote on a reused row are not shown.
                        row.Cells[symbolColumn.Index].Value = formatter.FormatSymbol(quote).Text;
                        
                        if (quote.Status == QuoteStatus.BadSymbol)
                        {
                            row.Cells[nameColumn.Index].Value = quote.Symbol + " is not a valid symbol";
                        }
                        else
                        {
                            row.Cells[nameColumn.Index].Value = quote.Exchange + " is not a valid exchange";
                        }

                        row.Cells[nameColumn.Index].Style.ForeColor = errorColor;
                        row.Cells[priceColumn.Index].Value = string.Empty;
                        row.Cells[percentChangeColumn.Index].Value = string.Empty;
                        row.Cells[amountChangeColumn.Index].Value = string.Empty;
                        row.Cells[volumeColumn.Index].Value = string.Empty;
                        row.Cells[noteColumn.Index].Value = string.Empty;
                    }

                    // put this row into the list
                    rows[key] = row;

                    // store the quote in the Tag field so we can easily find the quote given the row
                    row.Tag = quote;

                    // handledRows records every row this pass claimed, and the loop below removes
                    // all the others.
                    handledRows.Add(row);
                }
            }

            // remove what's left over
            for (int i = 0; i < grid.Rows.Count; ++i)
            {
                DataGridViewRow row = grid.Rows[i];

                if (!handledRows.Contains(row))
                {
                    grid.Rows.Remove(row);
                    rows.Remove((string)row.Cells[symbolColumn.Index].Value);
                    // Removing a row shifts the rows after it down by one, so i is stepped back to
                    // recheck the same index.
                    --i;
                }
            }
        }

        /// <summary>
        /// Each column is made visible when the string contains its QuoteFormatter code anywhere,
        /// so the order of the codes in the string does not matter.
        /// </summary>
        public void SetColumns(string columnString)
        {
            symbolColumn.Visible = columnString.Contains(QuoteFormatter.Symbol);
            volumeColumn.Visible = columnString.Contains(QuoteFormatter.Volume);
            priceColumn.Visible = columnString.Contains(QuoteFormatter.Price);
            percentChangeColumn.Visible = columnString.Contains(QuoteFormatter.PercentChange);
            nameColumn.Visible = columnString.Contains(QuoteFormatter.CompanyName);
            amountChangeColumn.Visible = columnString.Contains(QuoteFormatter.AmountChange);
            noteColumn.Visible = columnString.Contains(QuoteFormatter.Note);
        }

        #endregion

        #region Form Buttons

        private void closeButton_Click(object sender, EventArgs e)
        {
            // Hiding instead of closing keeps the form and its rows alive, so the window can be
            // shown again.
            Hide();
        }

        private void stocksButton_Click(object sender, EventArgs e)
        {
            // raise the show stocks window event
            if (stocksButtonClickEventHandler != null)
            {
                stocksButtonClickEventHandler(this, EventArgs.Empty);
            }
        }

        #endregion

        #region Sort

        private void grid_SortCompare(object sender, DataGridViewSortCompareEventArgs e)
        {
            if (e.Column == priceColumn || e.Column == volumeColumn || e.Column == percentChangeColumn || e.Column == amountChangeColumn)
            {
                string sNumber1 = StringUtils.GetNumber(e.CellValue1.ToString());
                string sNumber2 = StringUtils.GetNumber(e.CellValue2.ToString());
                double number1 = (sNumber1 == string.Empty) ? double.MinValue : Convert.ToDouble(sNumber1);
                double number2 = (sNumber2 == string.Empty) ? double.MinValue : Convert.ToDouble(sNumber2);
                e.SortResult = number1.CompareTo(number2);
                e.Handled = true;
            }
        }

        #endregion

        #region grid_DoubleClick

        private void grid_DoubleClick(object sender, EventArgs e)
        {
            // figure out which cell, if any, was clicked
            Point p = this.grid.PointToClient(Cursor.Position);
            // Cursor.Position is in screen coordinates while HitTest needs grid client
            // coordinates, hence the conversion. A double-click on a header or on an empty area
            // gives another hit type and is ignored.
            DataGridView.HitTestInfo hit = this.grid.HitTest(p.X, p.Y);

            // if it was a content cell and there is one row selected...
            if (hit.Type == DataGridViewHitTestType.Cell && grid.SelectedRows.Count == 1)
            {
                // get the row and quote
                DataGridViewRow row = grid.SelectedRows[0];
                // The Tag set in UpdateGridRows carries the quote. Only Ok quotes are passed on,
                // so double-clicking an error row does nothing.
                Quote quote = row.Tag as Quote;

                // if it's a success and there's an event handler
                if (quote != null && quote.Status == QuoteStatus.Ok && onQuoteDoubleClicked != null)
                {
                    onQuoteDoubleClicked(quote, EventArgs.Empty);
                }
            }
        }

        #endregion

        #region WndProc

        protected override void WndProc(ref Message m)
        {
            // The jump list is set up when the taskbar-button-created message arrives, while
            // JumpList.InitializeAppId runs earlier in the constructor. The message still goes on
            // to the base handler afterwards.
            if (m.Msg == (int)Windows7Taskbar.TaskbarButtonCreatedMessage)
            {
                JumpList.InitializeJumpList();
            }

            base.WndProc(ref m);
        }

        #endregion

        #region Dispose

        protected override void Dispose(bool disposing)
        {
            // components stays null unless the designer adds components to it, and the check
            // avoids calling Dispose on null.
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #endregion
    }
}
