namespace StockTicker.Controls
{
    /// <summary>
    /// The grid that edits one portfolio's stocks.
    /// </summary>
    public class StocksDataGrid : CustomDataGridView
    {
    }
}
