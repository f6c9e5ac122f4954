using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using NLog;
using StockTicker.Components;
using StockTicker.Components.Portfolios;
using StockTicker.Components.QuoteRetriever;
using StockTicker.Utility;

namespace StockTicker.UI
{
  /// <summary>
  /// Editor for the active portfolio's symbol list. Changes stay in the list box until SaveSettings
  /// copies them into the portfolio.
  /// </summary>
  public class StockListControl : UserControl
  {
    #region Fields (6) 

    private static Logger logger = LogManager.GetCurrentClassLogger();
    private IContainer components;
    private ColorDialog colorDialog1;
    private Controls.CustomButton buttonMoveDownStock;
    private Controls.CustomButton buttonMoveUpStock;
    private TextBox textboxAdd;
    private Label label1;
    private ListBox listboxStocks;
    private Label label2;
    private ComboBox comboboxExchange;
    private TextBox textboxDescription;
    private Label label3;
    private Controls.CustomButton buttonRemoveStock;
    private Controls.CustomButton buttonAddStock;
    #endregion Fields 

    #region Constructors (1) 

    /// <summary>
    /// Constructs a new instance of the stock list control
    /// </summary>
    public StockListControl()
    {
      InitializeComponent();

      // Check for high-DPI
      using (Graphics graphics = CreateGraphics())
      {
        float dpiX = graphics.DpiX;
        float dpiY = graphics.DpiY;

        // Both axes must exceed 100 DPI. At the default 96 DPI the designer layout is used
        // unchanged.
        if (dpiX > 100f && dpiY > 100f)
        {
          logger.Info("This instance of Stock Ticker is running in high-DPI mode. Adjusting controls on the stock window.");
          buttonMoveDownStock.Left += 80;
          buttonMoveUpStock.Left += 80;
          // The width grows by 80 pixels, matching the 80 pixel shift of the move buttons.
          listboxStocks.Width += 80;
        }
      }

      // Load exchanges from the exchange enumeration
      foreach (Exchange exchange in Enum.GetValues(typeof(Exchange)))
      {
        // Items are added in enum value order, so a combo box index maps back to an Exchange only
        // while the enum values run 0, 1, 2 and so on with no gaps.
        comboboxExchange.Items.Add(exchange.ToString());
      }
      // Throws if Exchange has no members, since index 0 would then be out of range.
      comboboxExchange.SelectedIndex = 0;
    }

    #endregion Constructors 

    #region Methods (25) 

    // Protected Methods (3) 

    /// <summary>
    /// Handles the OnPaint event
    /// </summary>
    protected override void OnPaint(PaintEventArgs e)
    {
      base.OnPaint(e);
      // Width - 1 and Height - 1 keep the right and bottom edges of the border inside the client
      // area.
      ControlPaint.DrawBorder(e.Graphics,
          new Rectangle(0, 0, Width - 1, Height - 1),
          GraphicsObjects.OutlinePen.Color,
          ButtonBorderStyle.Solid);
    }
    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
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
      this.colorDialog1 = new System.Windows.Forms.ColorDialog();
      this.textboxAdd = new System.Windows.Forms.TextBox();
      this.label1 = new System.Windows.Forms.Label();
      this.listboxStocks = new System.Windows.Forms.ListBox();
      this.label2 = new System.Windows.Forms.Label();
      this.comboboxExchange = new System.Windows.Forms.ComboBox();
      this.textboxDescription = new System.Windows.Forms.TextBox();
      this.label3 = new System.Windows.Forms.Label();
      this.buttonMoveDownStock = new StockTicker.Controls.CustomButton();
      this.buttonMoveUpStock = new StockTicker.Controls.CustomButton();
      this.buttonRemoveStock = new StockTicker.Controls.CustomButton();
      this.buttonAddStock = new StockTicker.Controls.CustomButton();
      this.SuspendLayout();
      // 
      // colorDialog1
      // 
      this.colorDialog1.FullOpen = true;
      this.colorDialog1.ShowHelp = true;
      // 
      // textboxAdd
      // 
      this.textboxAdd.Location = new System.Drawing.Point(68, 8);
      this.textboxAdd.MaxLength = 12;
      this.textboxAdd.Name = "textboxAdd";
      this.textboxAdd.Size = new System.Drawing.Size(82, 20);
      this.textboxAdd.TabIndex = 0;
      this.textboxAdd.TextChanged += new System.EventHandler(this.textboxAdd_TextChanged);
      this.textboxAdd.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textboxAdd_KeyDown);
      // 
      // label1
      // 
      this.label1.AutoSize = true;
      this.label1.BackColor = System.Drawing.Color.Transparent;
      this.label1.Location = new System.Drawing.Point(4, 11);
      this.label1.Name = "label1";
      this.label1.Size = new System.Drawing.Size(44, 13);
      this.label1.TabIndex = 13;
      this.label1.Text = "Symbol:";
      // 
      // listboxStocks
      // 
      this.listboxStocks.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
      this.listboxStocks.FormattingEnabled = true;
      this.listboxStocks.IntegralHeight = false;
      this.listboxStocks.Location = new System.Drawing.Point(156, 8);
      this.listboxStocks.Name = "listboxStocks";
      this.listboxStocks.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
      this.listboxStocks.Size = new System.Drawing.Size(81, 210);
      this.listboxStocks.TabIndex = 6;
      this.listboxStocks.SelectedIndexChanged += new System.EventHandler(this.listboxStocks_SelectedIndexChanged);
      this.listboxStocks.KeyDown += new KeyEventHandler(this.listboxStocks_KeyDown);
      // 
      // label2
      // 
      this.label2.AutoSize = true;
      this.label2.BackColor = System.Drawing.Color.Transparent;
      this.label2.Location = new System.Drawing.Point(4, 40);
      this.label2.Name = "label2";
      this.label2.Size = new System.Drawing.Size(58, 13);
      this.label2.TabIndex = 14;
      this.label2.Text = "Exchange:";
      // 
      // comboboxExchange
      // 
      this.comboboxExchange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.comboboxExchange.FormattingEnabled = true;
      this.comboboxExchange.Location = new System.Drawing.Point(68, 37);
      this.comboboxExchange.Name = "comboboxExchange";
      this.comboboxExchange.Size = new System.Drawing.Size(82, 21);
      this.comboboxExchange.TabIndex = 1;
      this.comboboxExchange.KeyDown += new KeyEventHandler(this.textboxAdd_KeyDown);
      // 
      // textboxDescription
      // 
      this.textboxDescription.Location = new System.Drawing.Point(68, 68);
      this.textboxDescription.MaxLength = 1024;
      this.textboxDescription.Name = "textboxDescription";
      this.textboxDescription.Size = new System.Drawing.Size(82, 20);
      this.textboxDescription.TabIndex = 2;
      this.textboxDescription.KeyDown += new KeyEventHandler(this.textboxDescription_KeyDown);
      // 
      // label3
      // 
      this.label3.AutoSize = true;
      this.label3.BackColor = System.Drawing.Color.Transparent;
      this.label3.Location = new System.Drawing.Point(4, 71);
      this.label3.Name = "label3";
      this.label3.Size = new System.Drawing.Size(33, 13);
      this.label3.TabIndex = 16;
      this.label3.Text = "Description:";
      // 
      // buttonMoveDownStock
      // 
      this.buttonMoveDownStock.Anchor = System.Windows.Forms.AnchorStyles.Right;
      this.buttonMoveDownStock.Image = global::StockTicker.Properties.Resources.MoveDown;
      this.buttonMoveDownStock.Location = new System.Drawing.Point(247, 111);
      this.buttonMoveDownStock.Name = "buttonMoveDownStock";
      this.buttonMoveDownStock.Size = new System.Drawing.Size(24, 24);
      this.buttonMoveDownStock.TabIndex = 18;
      this.buttonMoveDownStock.UseVisualStyleBackColor = true;
      this.buttonMoveDownStock.Click += new System.EventHandler(this.buttonMoveDownStock_Click);
      // 
      // buttonMoveUpStock
      // 
      this.buttonMoveUpStock.Anchor = System.Windows.Forms.AnchorStyles.Right;
      this.buttonMoveUpStock.Image = global::StockTicker.Properties.Resources.MoveUp;
      this.buttonMoveUpStock.Location = new System.Drawing.Point(247, 71);
      this.buttonMoveUpStock.Name = "buttonMoveUpStock";
      this.buttonMoveUpStock.Size = new System.Drawing.Size(24, 24);
      this.buttonMoveUpStock.TabIndex = 17;
      this.buttonMoveUpStock.UseVisualStyleBackColor = true;
      this.buttonMoveUpStock.Click += new System.EventHandler(this.buttonMoveUpStock_Click);
      // 
      // buttonRemoveStock
      // 
      this.buttonRemoveStock.Location = new System.Drawing.Point(41, 137);
      this.buttonRemoveStock.Name = "buttonRemoveStock";
      this.buttonRemoveStock.Size = new System.Drawing.Size(77, 23);
      this.buttonRemoveStock.TabIndex = 4;
      this.buttonRemoveStock.Text = "&Remove";
      this.buttonRemoveStock.UseVisualStyleBackColor = true;
      this.buttonRemoveStock.Click += new System.EventHandler(this.buttonRemoveStock_Click);
      // 
      // buttonAddStock
      // 
      this.buttonAddStock.Location = new System.Drawing.Point(41, 108);
      this.buttonAddStock.Name = "buttonAddStock";
      this.buttonAddStock.Size = new System.Drawing.Size(77, 23);
      this.buttonAddStock.TabIndex = 3;
      this.buttonAddStock.Text = "&Add";
      this.buttonAddStock.UseVisualStyleBackColor = true;
      this.buttonAddStock.Click += new System.EventHandler(this.buttonAddStock_Click);
      // 
      // StockListControl
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.buttonMoveDownStock);
      this.Controls.Add(this.buttonMoveUpStock);
      this.Controls.Add(this.textboxDescription);
      this.Controls.Add(this.label3);
      this.Controls.Add(this.comboboxExchange);
      this.Controls.Add(this.label2);
      this.Controls.Add(this.buttonRemoveStock);
      this.Controls.Add(this.buttonAddStock);
      this.Controls.Add(this.textboxAdd);
      this.Controls.Add(this.label1);
      this.Controls.Add(this.listboxStocks);
      this.Name = "StockListControl";
      this.Size = new System.Drawing.Size(282, 225);
      this.ResumeLayout(false);
      this.PerformLayout();

    }
    /// <summary>
    /// Called when the add user control is loaded
    /// </summary>
    /// <param name="settings"></param>
    /// <param name="componentManager"></param>
    public void LoadSettings(Settings settings, ComponentManager componentManager)
    {
      // Only settings is checked. A null componentManager fails later when Get is called.
      if (settings == null)
      {
        throw new ArgumentNullException("settings");
      }

      // Add stocks to listbox
      listboxStocks.Items.Clear();
      PortfolioManager portfolioManager = componentManager.Get<PortfolioManager>();
      foreach (Stock stock in portfolioManager.GetActive().Stocks)
      {
        listboxStocks.Items.Add(stock);
      }

      // Refreshes the button states for the reloaded list, since Clear and Add do not go through
      // the text change handler.
      UpdateAddButton();
    }
    /// <summary>
    /// Called whenever the stock window is hidden or saved
    /// </summary>
    /// <param name="settings"></param>
    /// <param name="componentManager"></param>
    public void SaveSettings(Settings settings, ComponentManager componentManager)
    {
      if (settings == null)
      {
        throw new ArgumentNullException("settings");
      }

      // Get the stocks in the currently active portfolio
      PortfolioManager portfolioManager = componentManager.Get<PortfolioManager>();
      // The portfolio's list is replaced in list box order, so the on-screen order becomes the
      // saved order.
      portfolioManager.GetActive().Stocks.Clear();
      foreach (Stock stock in listboxStocks.Items)
      {
        portfolioManager.GetActive().Stocks.Add(stock);
      }

      QuoteRetriever quoteRetriever = componentManager.Get<QuoteRetriever>();
      // Quotes are refreshed only after the portfolio holds the new symbols.
      quoteRetriever.ForceUpdate();
    }
    /// <summary>
    /// Reset the add user control
    /// </summary>
    public void Reset()
    {
      // Reset the text box
      textboxAdd.Text = String.Empty;
    }
    /// <summary>
    /// Updates the add button active state based on whether or not there is text in the text box
    /// </summary>
    private void UpdateAddButton()
    {
      // Enable the add button if there is a symbol and we haven't exceeded the 
      // maximum number of symbols in any configuration of the app
      buttonAddStock.Enabled = textboxAdd.Text.Trim().Length > 0 &&
          listboxStocks.Items.Count < ProductInfo.GetMaxNumberOfSymbols();

      // Enable the remove button if an item is selected
      buttonRemoveStock.Enabled = listboxStocks.SelectedIndex != -1;
    }
    /// <summary>
    /// Called when the text in the symbol text box is changed
    /// </summary>
    private void textboxAdd_TextChanged(object sender, EventArgs e)
    {
      UpdateAddButton();
    }
    /// <summary>
    /// Called when the stocks list box selection changes
    /// </summary>
    private void listboxStocks_SelectedIndexChanged(object sender, EventArgs e)
    {
      UpdateAddButton();
    }
    /// <summary>
    /// Adds a stock to the list box
    /// </summary>
    private void buttonAddStock_Click(object sender, EventArgs e)
    {
      // Leading and trailing spaces and every "^" are removed, so for example " ^ABC " becomes
      // "ABC". Duplicate symbols are not rejected.
      string symbol = textboxAdd.Text.Trim().Replace("^", String.Empty);
      // The cast depends on the combo box holding the enum members in value order, as filled by
      // the constructor.
      Exchange exchange = (Exchange)comboboxExchange.SelectedIndex;
      string description = textboxDescription.Text;

      // Add the new stock
      Stock newStock = new Stock(symbol, exchange, description);
      listboxStocks.Items.Add(newStock);

      UpdateAddButton();

      // Clear controls and set focus for new symbol entry
      textboxDescription.Text = String.Empty;
      textboxAdd.Text = String.Empty;
      textboxAdd.Focus();
    }
    /// <summary>
    /// Removes a stock from the list box
    /// </summary>
    private void buttonRemoveStock_Click(object sender, EventArgs e)
    {
      // The selection is copied first because removing an item changes SelectedItems while the
      // loop runs.
      object[] selectedItems = new object[listboxStocks.SelectedItems.Count];
      listboxStocks.SelectedItems.CopyTo(selectedItems, 0);

      // Cannot use an iterator here because we are modifying the collection
      for (int i = 0; i < selectedItems.Length; i++)
      {
        // Remove deletes the first equal item, so selected duplicates are each removed once per
        // copy.
        listboxStocks.Items.Remove(selectedItems[i]);
      }
    }

    /// <summary>
    /// Called when a key is pressed in the symbol textbox
    /// </summary>
    private void textboxAdd_KeyDown(object sender, KeyEventArgs e)
    {
      HandleKeyDown(e);
    }
    private void HandleKeyDown(KeyEventArgs e)
    {
      // Only Return is handled. Every other key passes through to the control.
      if (e.KeyCode == Keys.Return)
      {
        // Stop the windows message sound from playing
        e.SuppressKeyPress = true;

        // This repeats the add button's own checks, because pressing Return does not look at
        // whether the button is enabled.
        if (listboxStocks.Items.Count >= ProductInfo.GetMaxNumberOfSymbols() ||
            textboxAdd.Text.Trim().Length == 0)
        {
          return;
        }

        // Simulate an add click
        buttonAddStock_Click(this, EventArgs.Empty);

        // Clear out the text box
        textboxAdd.Text = String.Empty;
      }
    }
    /// <summary>
    /// Called when a key is pressed in the description textbox
    /// </summary>
    private void textboxDescription_KeyDown(object sender, KeyEventArgs e)
    {
      HandleKeyDown(e);
    }
    /// <summary>
    /// Move stock down list of stocks
    /// </summary>
    private void buttonMoveDownStock_Click(object sender, EventArgs e)
    {
      // Moving only works with exactly one selected item. A multiple selection or no selection
      // does nothing.
      if (listboxStocks.SelectedItems.Count != 1)
        return;

      object selectedItem = listboxStocks.SelectedItems[0];

      int selectedItemIndex = listboxStocks.Items.IndexOf(selectedItem);
      // The last item stays where it is, but it is still reselected below.
      if (selectedItemIndex < listboxStocks.Items.Count - 1)
      {
        listboxStocks.Items.RemoveAt(selectedItemIndex);
        listboxStocks.Items.Insert(selectedItemIndex + 1, selectedItem);
      }

      // Reselecting by object keeps the moved item highlighted at its new index, so repeated
      // clicks keep moving it.
      listboxStocks.SelectedItems.Clear();
      listboxStocks.SelectedItems.Add(selectedItem);
    }
    /// <summary>
    /// Move stock up list of stocks
    /// </summary>
    private void buttonMoveUpStock_Click(object sender, EventArgs e)
    {
      if (listboxStocks.SelectedItems.Count != 1)
        return;

      object selectedItem = listboxStocks.SelectedItems[0];

      int selectedItemIndex = listboxStocks.Items.IndexOf(selectedItem);
      // The first item cannot move further up.
      if (selectedItemIndex > 0)
      {
        listboxStocks.Items.RemoveAt(selectedItemIndex);
        listboxStocks.Items.Insert(selectedItemIndex - 1, selectedItem);
      }

      listboxStocks.SelectedItems.Clear();
      listboxStocks.SelectedItems.Add(selectedItem);
    }
    /// <summary>
    /// Removes a stock from the list box
    /// </summary>
    private void listboxStocks_KeyDown(object sender, KeyEventArgs e)
    {
      if (e.KeyCode == Keys.Delete && listboxStocks.SelectedItems.Count > 0)
      {
        buttonRemoveStock_Click(this, EventArgs.Empty);
      }
    }

    #endregion Methods 
  }
}
