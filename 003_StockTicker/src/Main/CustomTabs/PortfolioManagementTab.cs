/*
 * Presents one portfolio as an editable grid, one row per stock with symbol, exchange, share
 * count, purchase price and commission, plus a name box that also sets the tab title. The
 * constructor fills the rows from a stock list, and GetPortfolio reads them back into a new
 * Portfolio. While the user edits, the grid's CellValidating handler passes each value to
 * RunErrorChecks, which sets the cell's error text and adjusts a running count published through
 * ErrorCountChanged and ErrorCount. CustomTextBoxCell and CustomTextBoxColumn draw the error icon
 * themselves, inset from the cell's right edge.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using NLog;

using StockTicker.Utility;
using StockTicker.Controls;
using StockTicker.Components.Portfolios;
using StockTicker.Properties;

namespace Main.CustomTabs
{
    /// <summary>
    /// Tab that edits one portfolio's holdings in a grid and reports the number of cells currently
    /// holding an error through ErrorCountChanged.
    /// </summary>
    internal sealed class PortfolioManagementTab : CustomTab
    {
        /// <summary>
        /// Used only to log a validated cell whose column matches none of the five known columns.
        /// </summary>
        private static NLog.Logger _logger = LogManager.GetCurrentClassLogger();

        #region Designer Generated Code
        private Label _nameLabel;
        private StocksDataGrid _portfolioGrid;
        private TextBox _nameTextBox;

        /// <summary>
        /// Number of cells whose error text is non-empty; only RunErrorChecks changes it, by one
        /// step each time a cell gains or loses an error.
        /// </summary>
        private int _errors = 0;
        private CustomTextBoxColumn _symbolColumn;
        private DataGridViewComboBoxColumn _exchangeColumn;
        private CustomTextBoxColumn _numSharesColumn;
        private CustomTextBoxColumn _priceColumn;
        private CustomTextBoxColumn _commsColumn;
        /// <summary>
        /// Hides Control.ParentForm with a settable field; when the owner sets it, renaming the
        /// portfolio invalidates that form so it repaints the new title.
        /// </summary>
        public new Form ParentForm = null;

        /// <summary>
        /// Carries the current error count to ErrorCountChanged subscribers.
        /// </summary>
        public sealed class ErrorCountChangedEventArgs: EventArgs
        {
            public int errors;
            public ErrorCountChangedEventArgs(int e)
            {
                errors = e;
            }
        }
        public delegate void ErrorCountChangedHandler(object sender, ErrorCountChangedEventArgs e);
        /// <summary>
        /// Raised with the new total each time the error count goes up or down.
        /// </summary>
        public event ErrorCountChangedHandler ErrorCountChanged;

        /// <summary>
        /// Adds the five columns in the order symbol, exchange, shares, price, commission, and the
        /// constructor builds each row's cells in that same order. Validation skips the new-row
        /// placeholder, so the empty row at the bottom never adds to the error count.
        /// </summary>
        private void InitializeComponent()
        {
            this._nameLabel = new System.Windows.Forms.Label();
            this._nameTextBox = new System.Windows.Forms.TextBox();
            this._portfolioGrid = new StocksDataGrid();
            _symbolColumn = new CustomTextBoxColumn();
            _exchangeColumn = new DataGridViewComboBoxColumn();
            _numSharesColumn = new CustomTextBoxColumn();
            _priceColumn = new CustomTextBoxColumn();
            _commsColumn = new CustomTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this._portfolioGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // _nameLabel
            // 
            this._nameLabel.AutoSize = true;
            this._nameLabel.Location = new System.Drawing.Point(10, 16);
            this._nameLabel.Name = "_nameLabel";
            this._nameLabel.Size = new System.Drawing.Size(81, 13);
            this._nameLabel.TabIndex = 0;
            this._nameLabel.Text = "Portfolio name:";
            // 
            // _nameTextBox
            // 
            this._nameTextBox.Location = new System.Drawing.Point(97, 13);
            this._nameTextBox.Name = "_nameTextBox";
            this._nameTextBox.Size = new System.Drawing.Size(119, 21);
            this._nameTextBox.TabIndex = 1;
            this._nameTextBox.TextChanged += new EventHandler((o, e) =>
            {
                this.Title = _nameTextBox.Text;
                if (ParentForm != null) ParentForm.Invalidate();
            });

            this._portfolioGrid.AllowUserToOrderColumns = true;
            this._portfolioGrid.AllowUserToResizeRows = false;
            this._portfolioGrid.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom)
                        | AnchorStyles.Left)
                        | AnchorStyles.Right));
            this._portfolioGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader;
            this._portfolioGrid.BackgroundColor = Color.White;
            this._portfolioGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this._portfolioGrid.Columns.AddRange(
                new System.Windows.Forms.DataGridViewColumn[] {
                    _symbolColumn,
                    _exchangeColumn,
                    _numSharesColumn,
                    _priceColumn,
                    _commsColumn
                    });
            this._portfolioGrid.EditMode = DataGridViewEditMode.EditOnEnter;
            this._portfolioGrid.Location = new System.Drawing.Point(13, 50);
            this._portfolioGrid.MultiSelect = false;
            this._portfolioGrid.Name = "portfolioGrid";
            this._portfolioGrid.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None;
            this._portfolioGrid.RowHeadersVisible = false;
            this._portfolioGrid.SelectionMode = DataGridViewSelectionMode.CellSelect;
            this._portfolioGrid.Size = new System.Drawing.Size(489, 166);
            this._portfolioGrid.TabIndex = 16;
            this._portfolioGrid.CellValidating += new DataGridViewCellValidatingEventHandler((o, e) =>
            {
                DataGridViewCell cell = _portfolioGrid[e.ColumnIndex, e.RowIndex];
                if (_portfolioGrid.Rows[e.RowIndex].IsNewRow) return;
                RunErrorChecks(e.FormattedValue, cell);
            });

            _symbolColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            _symbolColumn.FillWeight = 90;
            _symbolColumn.HeaderText = "Symbol";
            _symbolColumn.Name = "_symbolColumn";
            _symbolColumn.Resizable = DataGridViewTriState.True;

            _exchangeColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            _exchangeColumn.HeaderText = "Exchange";
            _exchangeColumn.Name = "_exchangeColumn";

            _numSharesColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            _numSharesColumn.FillWeight = 110;
            _numSharesColumn.HeaderText = "Number of shares";
            _numSharesColumn.Name = "_numSharesColumn";
            _numSharesColumn.Resizable = DataGridViewTriState.True;

            _priceColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            _priceColumn.FillWeight = 130;
            _priceColumn.HeaderText = "Purchase price";
            _priceColumn.Name = "_priceColumn";
            _priceColumn.Resizable = DataGridViewTriState.True;

            _commsColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            _commsColumn.FillWeight = 110;
            _commsColumn.HeaderText = "Commission";
            _commsColumn.Name = "_commsColumn";
            _commsColumn.Resizable = DataGridViewTriState.True;

            // 
            // PortfolioView
            //
            this.BackColor = SystemColors.Control;
            this.Controls.Add(this._portfolioGrid);
            this.Controls.Add(this._nameTextBox);
            this.Controls.Add(this._nameLabel);
            this.Font = new System.Drawing.Font("Verdana", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            this.Name = "_portfolioGrid";
            this.Size = new System.Drawing.Size(518, 233);
            ((System.ComponentModel.ISupportInitialize)(this._portfolioGrid)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        /// <summary>
        /// The caption sets both the title and the name box; the name box's TextChanged handler
        /// then sets the title again.
        /// </summary>
        public PortfolioManagementTab(string caption, List<Stock> stocks)
        {
            InitializeComponent();

            // configure the colors
            BackColor = GraphicsObjects.PanelBackgroundColor;
            _portfolioGrid.GridColor = GraphicsObjects.OutlinePen.Color;

            Title = caption;
            _nameTextBox.Text = caption;
            // Looks the column up by the Name given in InitializeComponent; if the lookup fails,
            // the shared item list and the default are not set.
            DataGridViewComboBoxColumn exchangeColumn =
                _portfolioGrid.Columns["_exchangeColumn"] as DataGridViewComboBoxColumn;
            if (exchangeColumn != null)
            {
                foreach (Exchange exchange in Enum.GetValues(typeof(Exchange)))
                {
                    exchangeColumn.Items.Add(exchange.ToString());
                }
                // Cells with a null value, such as the new-row placeholder, show NASDAQ;
                // GetPortfolio writes the same name into null cells, so the value shown is the
                // value saved.
                exchangeColumn.DefaultCellStyle.NullValue = Exchange.NASDAQ.ToString();
            }

            foreach (Stock stock in stocks)
            {
                // Cells are added in column order, so the nth cell lands in the nth column; a
                // different order would put values under the wrong headers.
                DataGridViewRow stockRow = new DataGridViewRow();
                CustomTextBoxCell cell;

                cell = new CustomTextBoxCell();
                cell.Value = stock.Symbol;
                stockRow.Cells.Add(cell);

                // This cell is built directly rather than from the column template, so it needs
                // its own copy of the exchange names before its Value is set to one of them.
                DataGridViewComboBoxCell combobox = new DataGridViewComboBoxCell();
                foreach (Exchange exchange in Enum.GetValues(typeof(Exchange)))
                {
                    combobox.Items.Add(exchange.ToString());
                }
                combobox.Value = stock.Exchange.ToString();
                stockRow.Cells.Add(combobox);

                cell = new CustomTextBoxCell();
                // Numbers are stored as int and double objects rather than text; GetPortfolio
                // accepts both these and user-typed strings.
                cell.Value = stock.NumberOfShares;
                stockRow.Cells.Add(cell);

                cell = new CustomTextBoxCell();
                cell.Value = stock.PurchasePrice;
                stockRow.Cells.Add(cell);

                cell = new CustomTextBoxCell();
                cell.Value = stock.Commision;
                stockRow.Cells.Add(cell);

                _portfolioGrid.Rows.Add(stockRow);
            }
        }

        /// <summary>
        /// Each call creates a new Portfolio, so it takes the next id from Portfolio.NextId rather
        /// than reusing an earlier one.
        /// </summary>
        public Portfolio GetPortfolio()
        {
            Portfolio portfolio = new Portfolio();
            portfolio.Name = _nameTextBox.Text;
            foreach (DataGridViewRow row in this._portfolioGrid.Rows)
            {
                // Skips the empty row the grid keeps at the bottom for adding entries.
                if (row.IsNewRow) continue;

                string symbol = StringUtils.MakeNotNull((string)row.Cells[_symbolColumn.Index].Value);
                if (row.Cells[_exchangeColumn.Index].Value == null)
                    row.Cells[_exchangeColumn.Index].Value = Exchange.NASDAQ.ToString();
                Exchange exchange = (Exchange)Enum.Parse(typeof(Exchange), StringUtils.MakeNotNull((string)row.Cells[_exchangeColumn.Index].Value));
                // A blank shares cell holds null, which Convert.ToInt32 turns into 0.
                int numberOfShares = Convert.ToInt32(row.Cells[_numSharesColumn.Index].Value);

                double price = 0.0;
                if (row.Cells[_priceColumn.Index].Value != null)
                    price = Convert.ToDouble(StringUtils.StripPrice(row.Cells[_priceColumn.Index].Value + string.Empty));

                double comms = 0.0;
                if (row.Cells[_commsColumn.Index].Value != null)
                    comms = Convert.ToDouble(StringUtils.StripPrice(row.Cells[_commsColumn.Index].Value + string.Empty));

                Stock stock = new Stock(symbol, exchange, numberOfShares, price, comms, String.Empty);
                portfolio.Stocks.Add(stock);
            }
            return portfolio;
        }

        /// <summary>
        /// Checks the value entered into a grid cell, sets the cell's error text
        /// and keeps the error count up to date.
        /// </summary>
        /// <param name="formattedValue">Value entered by the user.</param>
        /// <param name="cell">Cell being validated.</param>
        private void RunErrorChecks(object formattedValue, DataGridViewCell cell)
        {
            if (cell == null) return;
            // A formatted value that is not a string becomes null through the as cast; MakeNotNull
            // is applied before any length is read.
            string userInput = StringUtils.MakeNotNull(formattedValue as string);
            string oldError = string.Empty;

            // The previous error text is kept so the counting step below can tell whether this
            // cell moved between having and not having an error.
            oldError = cell.ErrorText;

            if (cell.ColumnIndex == _symbolColumn.Index)
            {
                // An empty symbol is the only error checked for this column.
                if (userInput.Length == 0)
                {
                    cell.ErrorText = "Text must not be empty";
                }
                else
                {
                    cell.ErrorText = string.Empty;
                }
            }
            else if (cell.ColumnIndex == _exchangeColumn.Index)
            {
                // the exchange column is not checked
            }
            else if (cell.ColumnIndex == _numSharesColumn.Index)
            {
                int numShares = 0;
                // Empty input passes, and only non-empty text that int.TryParse rejects is an
                // error: "12" clears it, while "12.5" or "abc" sets it.
                if (userInput.Length > 0 && !int.TryParse(userInput, out numShares))
                {
                    cell.ErrorText = "Must be a valid integer";
                }
                else
                {
                    cell.ErrorText = string.Empty;
                }
            }
            else if (cell.ColumnIndex == _priceColumn.Index)
            {
                // As with shares, empty input passes and StringUtils.IsPrice judges anything else.
                if (userInput.Length > 0 && !StringUtils.IsPrice(userInput))
                {
                    cell.ErrorText = "Must be a valid price";
                }
                else
                {
                    cell.ErrorText = string.Empty;
                }
            }
            else if (cell.ColumnIndex == _commsColumn.Index)
            {
                // Commission follows the same price rule as the purchase price.
                if (userInput.Length > 0 && !StringUtils.IsPrice(userInput))
                {
                    cell.ErrorText = "Must be a valid price";
                }
                else
                {
                    cell.ErrorText = string.Empty;
                }
            }
            else
            {
                // Only logs; the cell's error text is left as it was, so the count does not
                // change.
                _logger.Error("Unregistered column index" + cell.ColumnIndex);
            }
            //statistics section, compare old and new error text;
            //NEW     -     OLD         RESULT
            //""      -     ""          no change
            //""      -     "SOME ERR"  increase
            //"SOME E"-       ""        decrease
            //"A"     -     "B"         no change
            if (cell.ErrorText.Length > 0 && oldError.Length == 0) //no -> error
            {
                // Example: a blank symbol cell gets "Text must not be empty" while its old text
                // was empty, so the count goes from 0 to 1 and subscribers receive 1; typing "ABC"
                // later clears the text, and the branch below returns the count to 0.
                _errors++;
                OnErrorCountChanged(_errors);
            }
            else if (cell.ErrorText.Length == 0 && oldError.Length > 0) //error -> no error
            {
                _errors--;
                OnErrorCountChanged(_errors);
            }
        }

        /// <summary>
        /// Raises ErrorCountChanged only when it has subscribers.
        /// </summary>
        private void OnErrorCountChanged(int e)
        {
            if (ErrorCountChanged != null)
            {
                ErrorCountChanged(this, new ErrorCountChangedEventArgs(e));
            }
        }

        /// <summary>
        /// Read-only view of the same count that ErrorCountChanged reports.
        /// </summary>
        public int ErrorCount
        {
            get { return _errors; }
        }

        /// <summary>
        /// Custom control to support error rendering.
        /// </summary>
        public sealed class CustomTextBoxCell : DataGridViewTextBoxCell
        {
            public CustomTextBoxCell()
            {
            }
            protected override void Paint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates cellState, object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
            {
                // The ErrorIcon part is masked out of the base painting so the grid's own icon is
                // not drawn; the replacement is drawn below.
                base.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts & ~DataGridViewPaintParts.ErrorIcon);
                if (this.ErrorText != null && this.ErrorText.Length > 0)
                {
                    // Example: a cell at X=0 that is 100 wide and 22 high, with a 16 by 16 icon,
                    // gets the icon at x = 0 + 100 - 16 - 8 = 76 and a y offset of (22 - 16) / 2 =
                    // 3. The icon is right-aligned with an 8 pixel margin and centred vertically.
                    graphics.DrawImage(Resources.ErrorIcon, cellBounds.X + cellBounds.Width - Resources.ErrorIcon.Width - 8, cellBounds.Y + (cellBounds.Height - Resources.ErrorIcon.Height) / 2);
                }
            }
        }
        public sealed class CustomTextBoxColumn : DataGridViewTextBoxColumn
        {
            public CustomTextBoxColumn()
            {
                // Setting the template makes the rows the grid creates for user entries use
                // CustomTextBoxCell too, not only the rows built in the constructor.
                this.CellTemplate = new CustomTextBoxCell();
            }
        }
    }
}
