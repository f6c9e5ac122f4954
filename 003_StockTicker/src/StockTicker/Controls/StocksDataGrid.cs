using System.Windows.Forms;

namespace StockTicker.Controls
{
    /// <summary>
    /// The grid that edits one portfolio's stocks.
    /// </summary>
    public class StocksDataGrid : CustomDataGridView
    {
        /// <summary>
        /// True while a key the user pressed is handled.
        /// </summary>
        private bool keyPressed;

        protected override bool ProcessKeyEventArgs(ref Message m)
        {
            keyPressed = true;
            try
            {
                return base.ProcessKeyEventArgs(ref m);
            }
            finally
            {
                keyPressed = false;
            }
        }

        /// <summary>
        /// Mono turns the new row into a stock whenever an edit in it ends, even one it began itself
        /// on setting the current cell or on a click, so an untouched new row became a blank stock;
        /// there only a typed key begins an edit. Mono also reads the edited text back as the type
        /// of the cell's value, so a loaded number could not be emptied or mistyped: the cell holds
        /// the text it shows while it is edited.
        /// </summary>
        protected override void OnCellBeginEdit(DataGridViewCellCancelEventArgs e)
        {
            e.Cancel = e.RowIndex == NewRowIndex && !keyPressed;
            DataGridViewCell cell = this[e.ColumnIndex, e.RowIndex];
            if (!e.Cancel && cell.Value != null)
                cell.Value = cell.FormattedValue;
            base.OnCellBeginEdit(e);
        }

        /// <summary>
        /// Mono commits an emptied cell as "" where .NET gives the cell's null value, so a cell left
        /// empty reads as nothing entered.
        /// </summary>
        protected override void OnCellEndEdit(DataGridViewCellEventArgs e)
        {
            DataGridViewCell cell = this[e.ColumnIndex, e.RowIndex];
            if (string.Empty.Equals(cell.Value))
                cell.Value = null;
            base.OnCellEndEdit(e);
        }
    }
}
