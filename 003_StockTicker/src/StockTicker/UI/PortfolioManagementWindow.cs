/*
 * Edits the manager's portfolios as tabs, one per portfolio, and writes the whole set back only
 * when OK is pressed. Every tab reports its error count to one shared handler, which keeps OK
 * disabled while any tab has errors. Delete stays disabled unless more than one tab exists. OK and
 * Cancel hide the window rather than closing it, so Populate rebuilds the tabs from the manager
 * each time the controller shows it.
 */
namespace StockTicker.UI
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Windows.Forms;

    using StockTicker.Components.Portfolios;
    using StockTicker.Controls;
    using StockTicker.Utility;
    using Main.CustomTabs;

    using Control = System.Windows.Forms.Control;

    public class PortfolioManagementWindow : BaseForm
    {
        private PortfolioManager manager;

        private System.ComponentModel.IContainer components;
        private CustomButton OKButton;
        private CustomButton CancelButton;
        private CustomButton NewButton;
        private CustomButton DeleteButton;
        private CustomTabControl customTabControl;

        public PortfolioManagementWindow(PortfolioManager manager)
        {
            this.InitializeComponent();
            this.manager = manager;
            this.Populate();
        }

        public void Populate()
        {
            // Unhooks the old tabs first, so tabs about to be cleared no longer call back into the
            // OK check.
            foreach (PortfolioManagementTab tab in this.customTabControl.Tabs)
            {
                tab.ErrorCountChanged -= new PortfolioManagementTab.ErrorCountChangedHandler(tab_OnErrorCountChanged);                
            }
            
            this.customTabControl.Clear();

            foreach (Portfolio portfolio in this.manager)
            {
                PortfolioManagementTab tab = new PortfolioManagementTab(portfolio.Name, portfolio.Stocks);
                tab.ErrorCountChanged += new PortfolioManagementTab.ErrorCountChangedHandler(tab_OnErrorCountChanged);
                tab.ParentForm = this;

                this.customTabControl.AddTab(tab, false);

                // The manager's active portfolio becomes the selected tab.
                if (manager.GetActive() == portfolio)
                {
                    this.customTabControl.ActiveTab = tab;
                }
            }

            this.EnableDeletion();
        }

        /// <summary>
        /// Checks every tab, not just the sender. OK stays disabled while any tab holds a cell with
        /// an error.
        /// </summary>
        private void tab_OnErrorCountChanged(object sender, PortfolioManagementTab.ErrorCountChangedEventArgs e)
        {
            bool errorFound = false;
            foreach (PortfolioManagementTab tab in this.customTabControl.Tabs)
            {
                if (tab.ErrorCount > 0)
                {
                    errorFound = true;
                    break;
                }
            }

            this.OKButton.Enabled = !errorFound;
        }

        private void NewButton_Click(object sender, EventArgs e)
        {
            string name = this.GetValidTabName();
            // A new tab starts with no stocks and joins the same error handler as the others, so
            // its errors also hold OK back.
            PortfolioManagementTab newTab = new PortfolioManagementTab(name, new List<Stock>());
            newTab.ErrorCountChanged += new PortfolioManagementTab.ErrorCountChangedHandler(tab_OnErrorCountChanged);
            newTab.ParentForm = this;

            this.customTabControl.AddTab(newTab, true);
            this.customTabControl.ActiveTab = newTab;
            
            this.EnableDeletion();
        }

        /// <summary>
        /// Counts titles starting with "Portfolio". None gives "Portfolio"; two give "Portfolio 3",
        /// or the next number not in use.
        /// </summary>
        private string GetValidTabName()
        {
            string name = "Portfolio";

            // Any title that begins with "Portfolio", such as "Portfolio X", adds to the count.
            int count = 0;
            foreach (PortfolioManagementTab tab in this.customTabControl.Tabs)
            {
                if (tab.Title.StartsWith(name))
                {
                    count++;
                }
            }

            if (count == 0)
            {
                return name;
            }

            // After a delete, the next number may still be taken: "Portfolio 3" stays when
            // "Portfolio 2" goes.
            int number = count + 1;
            while (this.customTabControl.Tabs.Exists(tab => tab.Title == name + " " + number))
            {
                number++;
            }
            return name + " " + number;
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            this.SavePortfolios();

            // Hides instead of closing, so the same instance can be shown again and repopulated.
            this.Hide();
        }

        private void CancelButton_Click(object sender, EventArgs e)
        {
            // Unsaved edits stay in the tabs until the next show, when Populate replaces them with
            // the manager's data.
            this.Hide();
        }

        private void EnableDeletion()
        {
            // Keeping at least one tab lets SavePortfolios take savedPortfolios[0] as the active
            // portfolio.
            this.DeleteButton.Enabled = (this.customTabControl.Tabs.Count > 1);
        }

        private void SavePortfolios()
        {
            PortfolioList savedPortfolios = new PortfolioList();
            
            foreach (PortfolioManagementTab tab in this.customTabControl.Tabs)
            {
                savedPortfolios.Add(tab.GetPortfolio());
            }

            // The first tab becomes the active portfolio, whichever one was active before.
            this.manager.SetPortfolios(savedPortfolios, savedPortfolios[0]);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(PortfolioManagementWindow));
            this.customTabControl = new CustomTabControl();
            this.NewButton = new CustomButton();
            this.DeleteButton = new CustomButton();
            this.OKButton = new CustomButton();
            this.CancelButton = new CustomButton();
            this.SuspendLayout();

            this.customTabControl.ActiveTab = null;
            this.customTabControl.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.customTabControl.BackColor = System.Drawing.Color.Transparent;
            this.customTabControl.Font = new System.Drawing.Font("Segoe UI", 8.25F);
            this.customTabControl.Location = new System.Drawing.Point(7, 7);
            this.customTabControl.Name = "customTabControl";
            this.customTabControl.ShowDropDown = true;
            this.customTabControl.Size = new System.Drawing.Size(524, 255);
            this.customTabControl.TabIndex = 0;

            this.NewButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.NewButton.Location = new System.Drawing.Point(7, 270);
            this.NewButton.Name = "NewButton";
            this.NewButton.Size = new System.Drawing.Size(97, 23);
            this.NewButton.TabIndex = 1;
            this.NewButton.Text = "New Portfolio";
            this.NewButton.UseVisualStyleBackColor = true;
            this.NewButton.Click += new System.EventHandler(this.NewButton_Click);

            this.DeleteButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.DeleteButton.Location = new System.Drawing.Point(120, 270);
            this.DeleteButton.Name = "DeleteButton";
            this.DeleteButton.Size = new System.Drawing.Size(97, 23);
            this.DeleteButton.TabIndex = 2;
            this.DeleteButton.Text = "Delete Portfolio";
            this.DeleteButton.UseVisualStyleBackColor = true;
            this.DeleteButton.Click += new System.EventHandler(
                delegate(object sender, EventArgs e)
                    {
                        CustomTab activeTab = this.customTabControl.ActiveTab;
                        if (activeTab == null)
                        {
                            throw new ApplicationException("Cannot delete non-management tab from portfolio manager.");
                        }

                        DialogResult result = MessageBox.Show(
                            "This action will delete the portfolio '" + activeTab.Title + "'.  Are you sure you want to proceed?",
                            "Delete Portfolio",
                            MessageBoxButtons.OKCancel,
                            MessageBoxIcon.Question);

                        if (result == DialogResult.OK)
                        {
                            this.customTabControl.RemoveTab(activeTab);
                            // The removed tab may have been the one holding OK back.
                            this.tab_OnErrorCountChanged(activeTab, null);
                        }

                        this.EnableDeletion();
                    });

            this.OKButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.OKButton.Location = new System.Drawing.Point(396, 270);
            this.OKButton.Name = "OKButton";
            this.OKButton.Size = new System.Drawing.Size(67, 23);
            this.OKButton.TabIndex = 3;
            this.OKButton.Text = "OK";
            this.OKButton.UseVisualStyleBackColor = true;
            this.OKButton.Click += new System.EventHandler(this.OKButton_Click);

            this.CancelButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.CancelButton.DialogResult = DialogResult.Cancel;
            this.CancelButton.Location = new System.Drawing.Point(469, 270);
            this.CancelButton.Name = "CancelButton";
            this.CancelButton.Size = new System.Drawing.Size(67, 23);
            this.CancelButton.TabIndex = 4;
            this.CancelButton.Text = "Cancel";
            this.CancelButton.UseVisualStyleBackColor = true;
            this.CancelButton.Click += new System.EventHandler(this.CancelButton_Click);

            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            base.CancelButton = this.CancelButton;
            this.ClientSize = new System.Drawing.Size(543, 298);
            this.Controls.Add(this.CancelButton);
            this.Controls.Add(this.OKButton);
            this.Controls.Add(this.DeleteButton);
            this.Controls.Add(this.NewButton);
            this.Controls.Add(this.customTabControl);
            this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.Name = "PortfolioManagementWindow";
            this.Text = "Portfolio Manager";
            this.ResumeLayout(false);
        }
    }
}
