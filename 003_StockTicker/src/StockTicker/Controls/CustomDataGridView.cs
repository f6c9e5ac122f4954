using System.Windows.Forms;

namespace StockTicker.Controls
{
    /// <summary>
    /// The program's grid, double-buffered against flicker while quotes refresh.
    /// </summary>
    public class CustomDataGridView : DataGridView
    {
        public CustomDataGridView()
        {
            DoubleBuffered = true;
        }
    }
}
