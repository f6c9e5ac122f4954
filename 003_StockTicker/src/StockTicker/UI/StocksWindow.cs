/*
 * Shows the stock list editor as a dialog and connects it to the settings and component manager.
 * The constructor fills the embedded list control from the active portfolio. OK writes the list
 * back to that portfolio, which also forces a quote update, and then closes. Cancel reloads the
 * list from the portfolio, discarding unsaved edits, and then closes.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using StockTicker.Components;
using StockTicker.Controls;
using StockTicker.Utility;

namespace StockTicker.UI
{
  public class StocksWindow : BaseForm
  {
    #region Fields (6) 

    /// <summary>
    /// Kept from the constructor so the save and revert paths can pass the same objects back to the
    /// list control.
    /// </summary>
    private Settings settings;
    private ComponentManager componentManager;
    private IContainer components;
    private CustomButton buttonCancel;
    private CustomButton buttonOk;
    private StockListControl stockListControl;
    #endregion Fields 

    #region Constructors (1) 

    /// <summary>
    /// Constructs a new instance of the add window
    /// </summary>
    /// <param name="settings"></param>
    /// <param name="manager"></param>
    public StocksWindow(Settings settings, ComponentManager manager)
    {
      this.settings = settings;
      this.componentManager = manager;

      // stockListControl is created inside InitializeComponent, so this call must come before
      // LoadSettings or the control would still be null.
      InitializeComponent();

      // Load content
      stockListControl.LoadSettings(settings, manager);
    }

    #endregion Constructors 

    #region Methods (7) 

    // Private Methods (6) 

    /// <summary>
    /// Called when the save button is clicked
    /// </summary>
    private void buttonSave_Click(object sender, EventArgs e)
    {
      // Saving runs before Close, so the portfolio takes the list as edited before the window goes
      // away.
      SetInformation();
      Close();
    }
    /// <summary>
    /// Set the application's data
    /// </summary>
    private void SetInformation()
    {
      stockListControl.SaveSettings(settings, componentManager);
    }
    /// <summary>
    /// Reverts changes
    /// </summary>
    private void Revert()
    {
      // LoadSettings clears the list box and refills it from the active portfolio, so any add,
      // remove or reorder not yet saved is lost.
      stockListControl.LoadSettings(settings, componentManager);
    }
    /// <summary>
    /// Called when the visiblity of the window changes
    /// </summary>
    protected override void OnVisibleChanged(EventArgs e)
    {
      // Runs only when the window is being hidden. Reset clears just the symbol box and leaves the
      // stock list as it is.
      if (!this.Visible)
      {
        stockListControl.Focus();
        stockListControl.Reset();
      }

      base.OnVisibleChanged(e);
    }
    /// <summary>
    /// Releases unmanaged and - optionally - managed resources
    /// </summary>
    /// <param name="disposing">True to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }
    /// <summary>
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StocksWindow));
      this.buttonCancel = new StockTicker.Controls.CustomButton();
      this.buttonOk = new StockTicker.Controls.CustomButton();
      this.stockListControl = new StockTicker.UI.StockListControl();
      this.SuspendLayout();
      // 
      // buttonCancel
      // 
      this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.buttonCancel.Location = new System.Drawing.Point(205, 218);
      this.buttonCancel.Name = "buttonCancel";
      this.buttonCancel.Size = new System.Drawing.Size(77, 23);
      this.buttonCancel.TabIndex = 2;
      this.buttonCancel.Text = "&Cancel";
      this.buttonCancel.UseVisualStyleBackColor = true;
      this.buttonCancel.Click += new EventHandler((sender, eventArgs)
        =>
          {
            Revert();
            Close();
          }
      );
      // 
      // buttonOk
      // 
      this.buttonOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.buttonOk.Location = new System.Drawing.Point(122, 218);
      this.buttonOk.Name = "buttonOk";
      this.buttonOk.Size = new System.Drawing.Size(77, 23);
      this.buttonOk.TabIndex = 1;
      this.buttonOk.Text = "&OK";
      this.buttonOk.UseVisualStyleBackColor = true;
      this.buttonOk.Click += new System.EventHandler(this.buttonSave_Click);
      // 
      // stockListControl
      // 
      this.stockListControl.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
      this.stockListControl.BackColor = System.Drawing.Color.Transparent;
      this.stockListControl.Location = new System.Drawing.Point(3, 4);
      this.stockListControl.Name = "stockListControl";
      this.stockListControl.Size = new System.Drawing.Size(281, 211);
      this.stockListControl.TabIndex = 0;
      // 
      // StocksWindow
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.CancelButton = this.buttonCancel;
      this.ClientSize = new System.Drawing.Size(288, 245);
      this.Controls.Add(this.stockListControl);
      this.Controls.Add(this.buttonCancel);
      this.Controls.Add(this.buttonOk);
      this.DoubleBuffered = true;
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.MinimumSize = new System.Drawing.Size(300, 269);
      this.Name = "StocksWindow";
      this.Text = "Stock List";
      this.ResumeLayout(false);

    }

    #endregion Methods 
  }
}
