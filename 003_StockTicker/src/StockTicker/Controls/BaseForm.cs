/*
 * A base form that turns on double buffering, adds an extended window style bit when its window is
 * created, and hides instead of closing when the user closes it.
 */
using System.Windows.Forms;
using System.Drawing;


namespace StockTicker.Controls
{
    public class BaseForm : Form
    {
        public BaseForm()
        {  
            DoubleBuffered = true;
        }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams baseParams = base.CreateParams;
                baseParams.ExStyle |= 0x02000000;
                return baseParams;
            }
        }

        private Brush BrushBackground;


        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // Only a Windows shutdown or Application.Exit actually closes the form. Any other
            // close is cancelled and the form is hidden, so it can be shown again.
            if (e.CloseReason != CloseReason.WindowsShutDown && e.CloseReason != CloseReason.ApplicationExitCall)
            {
                e.Cancel = true;
                this.Hide();

            }
            base.OnFormClosing(e);
        }

    }
}
