/*
 * A TrackBar with no ticks and no automatic height, whose Min, Max and Step pass straight through
 * to Minimum, Maximum and LargeChange.
 */
using System.Windows.Forms;

namespace StockTicker.Controls
{
    /// <summary>
    /// A slider from Min to Max that moves by Step.
    /// </summary>
    public class CustomSliderControl : TrackBar
    {
        public CustomSliderControl()
        {
            AutoSize = false;
            TickStyle = TickStyle.None;
        }

        public int Min
        {
            get { return Minimum; }
            set { Minimum = value; }
        }

        public int Max
        {
            get { return Maximum; }
            set { Maximum = value; }
        }

        public int Step
        {
            // LargeChange is the move made by Page Up, Page Down or a click on the track; the
            // arrow keys still move by SmallChange.
            get { return LargeChange; }
            set { LargeChange = value; }
        }
    }
}
