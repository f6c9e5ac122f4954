/*
 * Common base for mouse-driven behaviors on a form. The constructor hooks the form's MouseDown,
 * MouseMove and MouseUp events to three virtual handlers that do nothing here, so a subclass
 * overrides only the ones it needs. Every behavior gets a lock object from its creator, and
 * behaviors given the same instance can tell each other that one of them is handling a mouse
 * press. Dispose unhooks the handlers and drops the form.
 */
namespace StockTicker.Components.WindowBehavior
{
    using System;
    using System.Windows.Forms;
    using NLog;
    using StockTicker.Utility;

    public abstract class WindowBehaviorBase : IWindowBehavior
    {
        protected Form form;

        /// <summary>
        /// Passed in rather than created, so behaviors given the same instance see each other's
        /// Locked flag.
        /// </summary>
        protected WindowBehaviorManager.ExclusiveWindowLock windowLock;
        
        protected Settings settings;

        public WindowBehaviorBase(Form form, WindowBehaviorManager.ExclusiveWindowLock windowLock, Settings settings)
        {
            if (form == null)
            {
                throw new ArgumentNullException("form");
            }

            if (windowLock == null)
            {
                throw new ArgumentNullException("lockHandler");
            }

            if (settings == null)
            {
                throw new ArgumentNullException("settings");
            }

            this.form = form;
            this.windowLock = windowLock;
            this.settings = settings;

            // add a mouse handler
            this.form.MouseDown += this.OnFormMouseDown;
            this.form.MouseMove += this.OnFormMouseMove;
            this.form.MouseUp += this.OnFormMouseUp;
        }

        protected virtual void OnFormMouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
        }

        protected virtual void OnFormMouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
        }

        protected virtual void OnFormMouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
        }

        #region IDisposable Members

        /// <summary>
        /// Handles cleaning up mouse registration
        /// </summary>
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Default implementation of IDisposable
        /// </summary>
        /// <param name="disposing"></param>
        protected virtual void Dispose(bool disposing)
        {
            // Unhooks the same three handlers the constructor added. Setting form to null makes a
            // second Dispose do nothing.
            if (disposing == true && this.form != null)
            {
                this.form.MouseDown -= this.OnFormMouseDown;
                this.form.MouseMove -= this.OnFormMouseMove;
                this.form.MouseUp -= this.OnFormMouseUp;
                this.form = null;
            }
        }
        #endregion
    }
}
