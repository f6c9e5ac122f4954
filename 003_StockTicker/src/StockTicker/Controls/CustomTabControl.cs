using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace StockTicker.Controls
{
    /// <summary>
    /// Shows one tab per CustomTab, captioned with its Title, and tells when the active tab changes.
    /// </summary>
    public class CustomTabControl : UserControl
    {
        private TabControl tabPanel;
        private readonly List<CustomTab> tabs = new List<CustomTab>();

        public event EventHandler ActiveTabChanged;

        public CustomTabControl()
        {
            InitializeTabPanel();
        }

        public List<CustomTab> Tabs
        {
            get { return tabs; }
        }

        /// <summary>
        /// Set by the windows' designers; the tab strip scrolls when the tabs do not fit.
        /// </summary>
        public bool ShowDropDown { get; set; }

        public CustomTab ActiveTab
        {
            get { return tabPanel.SelectedIndex < 0 ? null : tabs[tabPanel.SelectedIndex]; }
            set
            {
                int index = tabs.IndexOf(value);
                if (index >= 0)
                    tabPanel.SelectedIndex = index;
            }
        }

        /// <summary>
        /// Makes the empty tab panel; existing tabs are dropped.
        /// </summary>
        public void InitializeTabPanel()
        {
            if (tabPanel != null)
            {
                Clear();
                Controls.Remove(tabPanel);
                tabPanel.Dispose();
            }
            tabPanel = new TabControl();
            tabPanel.Dock = DockStyle.Fill;
            tabPanel.SelectedIndexChanged += delegate
            {
                if (ActiveTabChanged != null)
                    ActiveTabChanged(this, EventArgs.Empty);
            };
            Controls.Add(tabPanel);
        }

        /// <summary>
        /// Adds the tab at the end; with select, it also becomes the active tab.
        /// </summary>
        public void AddTab(CustomTab tab, bool select)
        {
            TabPage page = new TabPage(tab.Title);
            tab.Dock = DockStyle.Fill;
            tab.TitleChanged += tab_TitleChanged;
            page.Controls.Add(tab);
            tabs.Add(tab);
            tabPanel.TabPages.Add(page);
            if (select)
                ActiveTab = tab;
        }

        public void RemoveTab(CustomTab tab)
        {
            int index = tabs.IndexOf(tab);
            if (index < 0)
                return;
            tab.TitleChanged -= tab_TitleChanged;
            tabs.RemoveAt(index);
            tabPanel.TabPages.RemoveAt(index);
        }

        public void Clear()
        {
            foreach (CustomTab tab in tabs)
                tab.TitleChanged -= tab_TitleChanged;
            tabs.Clear();
            tabPanel.TabPages.Clear();
        }

        private void tab_TitleChanged(object sender, EventArgs e)
        {
            int index = tabs.IndexOf((CustomTab)sender);
            if (index >= 0)
                tabPanel.TabPages[index].Text = tabs[index].Title;
        }
    }
}
