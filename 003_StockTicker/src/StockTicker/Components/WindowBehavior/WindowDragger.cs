/*
 * Moves a form with the left mouse button. A press starts a drag, each move shifts the form by the
 * distance the cursor travelled, and a release ends it. The start and end are reported to the form
 * through IWindowBehaviorTarget.
 */
using System.Windows.Forms;
using System.Drawing;
using StockTicker.Utility;
using StockTicker.UI;
using NLog;


namespace StockTicker.Components.WindowBehavior
{
    public class WindowDragger : WindowBehaviorBase
    {
        private bool _dragging = false;

        /// <summary>
        /// Cursor position in screen coordinates, as of the last press or move during a drag.
        /// </summary>
        private Point LastPoint = Point.Empty;

        public WindowDragger(Form form, WindowBehaviorManager.ExclusiveWindowLock windowLock, Settings settings)
            : base(form, windowLock, settings)
        { }

        protected override void OnFormMouseUp(object sender, MouseEventArgs e)
        {
            // Only a drag that this behavior began is ended here.
            if (e.Button == MouseButtons.Left && _dragging)
            {
                _dragging = false;
                (form as IWindowBehaviorTarget).EndOperation();
            }

        }

        protected override void OnFormMouseMove(object sender, MouseEventArgs e)
        {
            if (_dragging)
            {
                // Screen coordinates are used because the form moves under the cursor, so client
                // coordinates would not show the travel. For example, from (100,50) to (110,45)
                // the form shifts 10 right and 5 up.
                Point currentPoint = form.PointToScreen(e.Location);
                int deltaX = currentPoint.X - LastPoint.X;
                int deltaY = currentPoint.Y - LastPoint.Y;

                form.Location = new Point((form.Location.X + deltaX), (form.Location.Y + deltaY));

                LastPoint = currentPoint;
            }

        }

        protected override void OnFormMouseDown(object sender, MouseEventArgs e)
        {
            if (settings.Get<bool>(TickerWindow.LockedSetting))
            {
                return;
            }
            // WindowSizer sets windowLock while it resizes, and no drag starts while the lock is
            // set.
            if (windowLock.Locked)
            {
                return;
            }

            if (e.Button == MouseButtons.Left)
            {
                _dragging = true;
                LastPoint = form.PointToScreen(e.Location);
                (form as IWindowBehaviorTarget).BeginOperation();
            }

        }
    }
}
