namespace StockTicker.Components.WindowBehavior
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Windows.Forms;
    using StockTicker.Utility;

    /// <summary>
    /// Accepts a window (with additional IWindowbehaviorTarget interface) and attachs all the
    /// associated window-behavior classes to it.
    /// </summary>
    public class WindowBehaviorManager : StockTicker.Components.IComponent
    {
        /// <summary>
        /// Lets the various window behavior objects know if some other object is handling a mousedown event
        /// </summary>
        public class ExclusiveWindowLock
        {
            /// <summary>
            /// If another window behavior is handling the mouse down event, this is locked to true.  False if unlocked.
            /// </summary>
            public bool Locked = false;
        }

        // The form this object is helping
        private Form form;
        // All the window behaviors we are managing
        private List<IWindowBehavior> behaviors;
        private ExclusiveWindowLock windowLock = new ExclusiveWindowLock();

        /// <summary>
        /// Constructor that takes a form - we assume that you form implements IWindowBehaviorTarget - if it doesn't we throw an exception
        /// </summary>
        /// <param name="form">The form we're manaing</param>
        /// <param name="settings">The settings</param>
        /// <param name="allowMove">true if the form is draggable user by holding the left mouse button</param>
        /// <param name="allowResize">true if the form is resizable by dragging the right edge or bottom edge (and a corner)</param>
        /// <param name="allowContextMenu">true if the form shows a context menu upon right click</param>
        public WindowBehaviorManager(Form form, Settings settings, bool allowMove, bool allowResize, bool allowContextMenu)
        {
            // sanity check
            if (form == null)
            {
                throw new ArgumentNullException("form");
            }

            // sanity check
            if (form is IWindowBehaviorTarget == false)
            {
                throw new ArgumentException("form must implement the IWindowBehaviorTarget interface to work with WindowBehaviorManager");
            }

            this.form = form;
            this.behaviors = new List<IWindowBehavior>();

            // add the resize, drag and context menu handlers as allowed;
            // they share the window lock so only one handles a mouse down
            if (allowResize)
            {
                this.behaviors.Add(new WindowSizer(this.form, this.windowLock, settings));
            }

            if (allowMove)
            {
                this.behaviors.Add(new WindowDragger(this.form, this.windowLock, settings));
            }

            if (allowContextMenu)
            {
                this.behaviors.Add(new WindowContextMenuHandler(this.form, this.windowLock, settings));
            }
        }
        #region IDisposable Members

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Handles releasing the managed window behaviors.
        /// </summary>
        /// <param name="disposing"></param>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing == true)
            {
                foreach (IWindowBehavior b in this.behaviors)
                {
                    b.Dispose();
                }
                this.behaviors.Clear();
            }
        }
        #endregion
    }
}
