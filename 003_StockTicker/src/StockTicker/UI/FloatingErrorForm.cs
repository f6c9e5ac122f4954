using System;
using System.Drawing;
using System.Windows.Forms;

using StockTicker.Core.Utility;
using StockTicker.Utility;

namespace StockTicker.UI
{
	/// <summary>
	/// Provides a floating box to show error messages for user-input.
	/// </summary>
	public class FloatingErrorForm : Form
	{
		/// <summary>
		/// This control has focus when this form is shown.
		/// </summary>
		private Control attachedControl;

		/// <summary>
		/// The attached control's top-level window, whose moves and hiding close this form.
		/// </summary>
		private Control parent;
		
		/// <summary>
		/// This timer is used to fade this form into view when it is shown.
		/// </summary>
		private Timer timer;

		private System.ComponentModel.IContainer components;
		private Label errorText;

		/// <summary>
		/// Initializes a new instance of the FloatingErrorForm class.
		/// </summary>
		/// <param name="controlToAttachTo">This control has focus when this form is shown.</param>
		/// <param name="errorMessage">This message is displayed on this form.</param>
		/// <Exception cref="System.ArgumentNullException">The <paramref name="controlToAttachTo"/> control cannot be null.</Exception>
		public FloatingErrorForm(Control controlToAttachTo, string errorMessage)
		{
			if (controlToAttachTo == null)
				throw new ArgumentNullException("controlToAttachTo");

			InitializeComponent();
			
			// Set this form's size and text
			errorText.Text = errorMessage;
			using (Graphics graphics = CreateGraphics())
			{
				SizeF size = graphics.MeasureString(errorMessage, errorText.Font);
				// MeasureString returns fractional sizes and the int cast truncates, so 1 is
				// added. For example, 120.6 becomes 121 pixels wide.
				Width = (int)size.Width + 1;
				Height = (int)size.Height + 1;
			}

			// Make this form into a rounded rectangle. The Region keeps a copy, so the handle is freed.
			IntPtr roundRectRegion = NativeMethods.CreateRoundRectRgn(0, 0, Width, Height, 5, 5);
			Region = Region.FromHrgn(roundRectRegion);
			NativeMethods.DeleteObject(roundRectRegion);

			// Set the attached control and register for events
			attachedControl = controlToAttachTo;
			// Any edit to the attached control closes the popup.
			attachedControl.TextChanged += attachedControl_TextChanged;

			parent = attachedControl.Parent;
			// This walks up to the top-level control so that moving or hiding the owning window
			// closes the popup. The attached control must already have a Parent.
			while (parent.Parent != null)
			{
				parent = parent.Parent;
			}
			parent.Move += parent_Move;
			parent.VisibleChanged += parent_VisibleChanged;

			// Set this form's location
			Point location = GraphicsUtils.ClientToScreen(attachedControl.Handle, new Point(0, 0));
			// Screen coordinates of the control's top-left corner, moved down by its height so the
			// popup sits just below it.
			location.Y += attachedControl.Height;
			Location = location;

			// Select all text in the TextBox or ComboBox.
			if (attachedControl is TextBox)
				(attachedControl as TextBox).SelectAll();
			else if (attachedControl is ComboBox)
				(attachedControl as ComboBox).SelectAll();

			// Focus goes back to the control so the selected text can be retyped. The LostFocus
			// handler added in Show closes the popup once focus leaves.
			attachedControl.Focus();
		}

		/// <summary>
		/// Specifies custom window creation parameters (additional information passed to Win32 CreateWindowEx).
		/// </summary>
		/// <exception cref="System.ComponentModel.Win32Exception">The underlying Win32 CreateWindowEx call failed.</exception>
		protected override CreateParams CreateParams
		{
			get
			{
				CreateParams rv = base.CreateParams;
				// OR-ing keeps every base style and adds one extended style bit on top.
				rv.ExStyle |= 0x08000000;
				// The dialog frame style that ShowIcon = false adds is taken off again: Mono draws a
				// frame for it even on a borderless form, which left the text no room.
				rv.ExStyle &= ~0x00000001;
				return rv;
			}
		}

		/// <summary>
		/// Shows this form.
		/// </summary>
		public new void Show()
		{
			// The form starts invisible and fades in. At 0.05 per 25 ms tick it reaches 0.9 after
			// 18 ticks, about 450 ms.
			Opacity = 0;
			timer = new Timer();
			timer.Interval = 25;
			timer.Tick += timer_Tick;
			Windows.ShowNoActivate(this);
			// Pumps pending messages so the window is created and painted at zero opacity before
			// the fade starts.
			Application.DoEvents();
			timer.Start();

			attachedControl.LostFocus += attachedControl_LostFocus;
		}

		/// <summary>
		/// Handles an event from the attached control.
		/// </summary>
		/// <param name="sender">The object raising the event.</param>
		/// <param name="e">Information about the event.</param>
		void attachedControl_LostFocus(object sender, EventArgs e)
		{
			this.Close();
		}

		/// <summary>
		/// Increments this form's opacity.
		/// </summary>
		private void timer_Tick(object sender, EventArgs e)
		{
			// Fading stops at 0.9, the same opacity the designer sets.
			Opacity += 0.05;
			if (Opacity >= 0.9)
			{
				timer.Stop();
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">Whether or not to dispose managed resources.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (timer != null)
				{
					timer.Dispose();
				}
				if (components != null)
				{
					components.Dispose();
				}
				// The attached control and its window outlive this form, so its handlers go.
				attachedControl.TextChanged -= attachedControl_TextChanged;
				attachedControl.LostFocus -= attachedControl_LostFocus;
				parent.Move -= parent_Move;
				parent.VisibleChanged -= parent_VisibleChanged;
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			errorText = new Label();
			SuspendLayout();

			errorText.BackColor = Color.Transparent;
			errorText.Dock = DockStyle.Fill;
			errorText.Font = new Font(FontFamily.GenericSansSerif, 11.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
			errorText.ForeColor = Color.White;
			errorText.Location = new Point(0, 0);
			errorText.Margin = new Padding(0, 0, 0, 3);
			errorText.Name = "label1";
			errorText.Size = new Size(312, 19);
			errorText.TabIndex = 0;
			errorText.Text = "Error message";
			errorText.TextAlign = ContentAlignment.TopCenter;

			AutoScaleDimensions = new SizeF(6F, 13F);
			AutoScaleMode = AutoScaleMode.Font;
			BackColor = Color.FromArgb(64, 64, 64);
			ClientSize = new Size(312, 19);
			Controls.Add(errorText);
			DoubleBuffered = true;
			FormBorderStyle = FormBorderStyle.None;
			Name = "FloatingErrorForm";
			Opacity = 0.9;
			ShowIcon = false;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.Manual;
			Text = "FloatingErrorForm";
			TopMost = true;
			ResumeLayout(false);
		}
		
		/// <summary>
		/// Handles an event from the attached control.
		/// </summary>
		/// <param name="sender">The object raising the event.</param>
		/// <param name="e">Information about the event.</param>
		void attachedControl_TextChanged(object sender, EventArgs e)
		{
			Close();
		}
		
		/// <summary>
		/// Handles an event from the attached control.
		/// </summary>
		/// <param name="sender">The object raising the event.</param>
		/// <param name="e">Information about the event.</param>
		void parent_Move(object sender, EventArgs e)
		{
			Close();
		}
		
		/// <summary>
		/// Handles an event from the attached control.
		/// </summary>
		/// <param name="sender">The object raising the event.</param>
		/// <param name="e">Information about the event.</param>
		void parent_VisibleChanged(object sender, EventArgs e)
        {
        	Close();
        }
	}
}
