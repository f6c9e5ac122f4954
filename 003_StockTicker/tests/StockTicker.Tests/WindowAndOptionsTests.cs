using System.Drawing;
using System.Windows.Forms;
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
            Application.DoEvents();
            controller.SaveWindowVisibility();
        }

        using (var restored = new TestWindowController(settings))
        {
            Assert.True(restored.HasSavedPosition && restored.HasSavedSize && restored.HasSavedVisibility);
            Assert.Equal(new Rectangle(140, 90, 320, 200), restored.Window.Bounds);
            Assert.False(restored.Visible);
            restored.LoadWindowVisibility();
            Assert.True(restored.Visible);
        }
    }

    [Fact]
    public void OptionTabsRefuseBadInputWithTheFloatingErrorBox()
    {
        CheckCanSave(new TickerOptionsControl(), "comboBoxFontSize", "abc", "12");
        CheckCanSave(new GeneralOptionsControl(), "times", "0", "7");
        CheckCanSave(new QuoteRetrievalOptionsControl(), "refreshEverytextBox", "x", "30");
    }

    private static void CheckCanSave(OptionsWindowTab tab, string boxName, string bad, string good)
    {
        using (var form = new Form())
        {
            form.Controls.Add(tab);
            form.Show();
            var box = (Control)TestSetup.Member(tab, boxName);
            box.Text = bad;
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
