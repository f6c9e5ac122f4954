/*
 * Tests of the base window controller's saved state and of the options window's tabs. A minimal
 * WindowController<Form> subclass wraps a plain Form, so position, size and visibility can be
 * saved to one settings file and restored by a second controller over it. The options tests reach
 * private controls by name through TestSetup.Member and type bad and good values into them. They
 * then check what CanSave, OK and Cancel do.
 */
using System.Drawing;
using System.Windows.Forms;
using StockTicker.Components;
using StockTicker.Components.Notification;
using StockTicker.Components.Updater;
using StockTicker.Controls;
using StockTicker.UI;
using StockTicker.Utility;
using Xunit;

public class WindowAndOptionsTests
{
    private sealed class TestWindowController : WindowController<Form>
    {
        public TestWindowController(Settings settings) : base(settings)
        {
            window = new Form();
            // A manual start position lets the loaded bounds stand; otherwise Windows Forms picks
            // its own place when the form is shown.
            window.StartPosition = FormStartPosition.Manual;
            LoadWindowPosition();
            LoadWindowSize();
        }

        public Form Window
        {
            get { return window; }
        }
    }

    [Fact]
    public void WindowControllerKeepsAndRestoresPositionSizeAndVisibility()
    {
        Settings settings = TestSetup.NewSettings();
        using (var controller = new TestWindowController(settings))
        {
            Assert.False(controller.HasSavedPosition);
            controller.Visible = true;
            controller.Window.Bounds = new Rectangle(140, 90, 320, 200);
            // Lets the form handle the change of bounds before visibility is saved; no call in
            // this test saves position or size directly.
            Application.DoEvents();
            controller.SaveWindowVisibility();
        }

        using (var restored = new TestWindowController(settings))
        {
            Assert.True(restored.HasSavedPosition && restored.HasSavedSize && restored.HasSavedVisibility);
            Assert.Equal(new Rectangle(140, 90, 320, 200), restored.Window.Bounds);
            // Visibility is restored only by LoadWindowVisibility, not by the constructor.
            Assert.False(restored.Visible);
            restored.LoadWindowVisibility();
            Assert.True(restored.Visible);
        }
    }

    [Fact]
    public void OptionTabsRefuseBadInputWithTheFloatingErrorBox()
    {
        // Each tab is given a value it must refuse, then one it must accept.
        CheckCanSave(new TickerOptionsControl(), "comboBoxFontSize", "abc", "12");
        CheckCanSave(new GeneralOptionsControl(), "daysTextBox", "0", "7");
        CheckCanSave(new QuoteRetrievalOptionsControl(), "refreshEverytextBox", "150", "30");
    }

    [Fact]
    public void OptionsOKSavesEachTickerBoxToItsTokenAndALaterCancelDropsTheEdits()
    {
        Settings settings = TestSetup.NewSettings();
        using (var proxy = new TestProxy(request => string.Empty))
        using (ComponentManager components = TestSetup.CreateComponents(settings, proxy))
        {
            components.Create<TickerWindowController>(settings, components);
            components.Create<PortfolioViewController>(settings, components);
            components.Create<UpdateManager>(settings, components.Get<Notifier>());
            new SettingsListener(settings);
            OptionsWindowController options = components.Create<OptionsWindowController>(settings, components);
            OptionsWindow window = TestSetup.WindowOf(options);
            TickerOptionsControl ticker = (TickerOptionsControl)TestSetup.Member(window, "tickerOptions");
            Control fontSize = (Control)TestSetup.Member(ticker, "comboBoxFontSize");

            options.Visible = true;
            // Font size 16 with volume off: OK must store the size and rebuild the ticker format
            // without the Volume token while keeping the others.
            fontSize.Text = "16";
            ((CheckBox)TestSetup.Member(ticker, "checkBoxVolume")).Checked = false;
            ((CustomButton)TestSetup.Member(window, "OKButton")).PerformClick();
            Assert.Equal(16, settings.Get<int>(TickerWindow.FontSizeSetting));
            string format = settings.Get<string>(TickerWindow.QuoteFormatSetting);
            Assert.True(format.Contains(QuoteFormatter.AmountChange) && !format.Contains(QuoteFormatter.Volume), format);

            options.Visible = true;
            fontSize.Text = "20";
            ((CustomButton)TestSetup.Member(window, "CancelButton")).PerformClick();
            Assert.Equal("16", fontSize.Text);
        }
    }

    private static void CheckCanSave(OptionsWindowTab tab, string boxName, string bad, string good)
    {
        using (var form = new Form())
        {
            form.Controls.Add(tab);
            form.Show();
            var box = (Control)TestSetup.Member(tab, boxName);
            box.Text = bad;
            // The bad value must fail CanSave and leave an error form open; that form is hidden
            // before the good value is checked.
            Assert.False(tab.CanSave());
            Assert.NotNull(tab.ErrorForm);
            // No frame takes the room that the form was sized to for its text.
            Assert.Equal(tab.ErrorForm.Size, tab.ErrorForm.ClientSize);
            tab.HideErrorForm();
            box.Text = good;
            Assert.True(tab.CanSave());
        }
    }
}
