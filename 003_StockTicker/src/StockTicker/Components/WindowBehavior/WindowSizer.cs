/*
 * Resizes a form horizontally by its left or right edge. While no resize is running, mouse moves
 * within DragHandleOffset pixels of either edge switch the cursor. A left press there starts
 * sizing, sets the shared window lock that WindowDragger checks, and notifies the form. Each move
 * then changes width and position until the release clears the lock. The locked setting turns all
 * of this off.
 */
using System.Windows.Forms;
using System.Drawing;
using StockTicker.Utility;
using StockTicker.UI;


namespace StockTicker.Components.WindowBehavior
{
    public class WindowSizer : WindowBehaviorBase
    {
        private enum AreaEnum { None, Left, Right }

        public static readonly int DragHandleOffset = 3;

        private bool _sizing = false;

        private Point LastPoint = Point.Empty;

        /// <summary>
        /// The edge is picked on the press and is not recomputed while sizing.
        /// </summary>
        private AreaEnum DragArea;

        public WindowSizer(Form form, WindowBehaviorManager.ExclusiveWindowLock windowLock, Settings settings)
            : base(form, windowLock, settings)
        { }

        protected override void OnFormMouseUp(object sender, MouseEventArgs e)
        {
            // Only a resize that this behavior began is ended here.
            if (e.Button == MouseButtons.Left && _sizing)
            {
                _sizing = false;
                windowLock.Locked = false;
                (form as IWindowBehaviorTarget).EndOperation();
            }

        }

        protected override void OnFormMouseMove(object sender, MouseEventArgs e)
        {
            if (settings.Get<bool>(TickerWindow.LockedSetting))
            {
                return; 
            }
            if (!_sizing)
            {
                DragArea = GetAreaDrag(e.Location);
                if (DragArea != AreaEnum.None)
                {
                    form.Cursor = Cursors.SizeWE;
                    return; 
                }
                else
                {
                    form.Cursor = Cursors.Default;
                    return; 
                }
            }
            else
            {
                if (DragArea == AreaEnum.Left)
                {
                    // LastPoint is not updated here, because moving the left edge shifts client
                    // coordinates with it. For example, with LastPoint.X at 2 and the cursor at
                    // -8, diffX is 10. The form grows by 10 and moves 10 left, and the cursor is
                    // back at client X 2.
                    int diffX = LastPoint.X - e.X;
                    // Each step is applied only if the new width stays at or above
                    // MinimumSize.Width.
                    if (form.MinimumSize.Width <= form.Width + diffX)
                    {
                        form.SetBounds(form.Left - diffX, form.Top, form.Width + diffX, form.Height);
                        return; 
                    }

                }
                else if (DragArea == AreaEnum.Right)
                {
                    int diffX = LastPoint.X - e.X;
                    // Moving the right edge does not shift client coordinates, so LastPoint has to
                    // follow the cursor. For example, from 297 to 307 diffX is -10 and the width
                    // grows by 10.
                    form.Width -= diffX;
                    LastPoint = e.Location;
                    return;
                }

            }

        }

        protected override void OnFormMouseDown(object sender, MouseEventArgs e)
        {
            if (settings.Get<bool>(TickerWindow.LockedSetting))
            {
                return;
            }
            if (e.Button == MouseButtons.Left)
            {
                DragArea = GetAreaDrag(e.Location);
                if (DragArea != AreaEnum.None)
                {
                    windowLock.Locked = true;
                    _sizing = true; 
                    LastPoint = e.Location;
                    (form as IWindowBehaviorTarget).BeginOperation();
                }

            }

        }

        private AreaEnum GetAreaDrag(Point point)
        {
            // The left band is X from 0 to DragHandleOffset inclusive. The right band is measured
            // the same way in from the form's right edge.
            if (point.X <= DragHandleOffset)
            {
                return AreaEnum.Left; 
            }
            if (form.Width - point.X <= DragHandleOffset)
            {
                return AreaEnum.Right;
            }
            return AreaEnum.None;
        }

    }
}
