using System.Windows.Forms;

namespace StockTicker.Controls
{
    /// <summary>
    /// The program's button.
    /// </summary>
    public class CustomButton : Button
    {
    }
}
