using System.Drawing;
using System.Threading;
using System.Windows.Forms;

namespace StockTicker.Controls
{
    /// <summary>
    /// A drop-down list of the installed font faces. The faces are read once, on a worker thread,
    /// when the first picker is made; IsPopulated tells when that has finished.
    /// </summary>
    public class CustomFontPicker : ComboBox
    {
        private static string[] faceNames;
        private static readonly ManualResetEvent populated = new ManualResetEvent(false);

        static CustomFontPicker()
        {
            ThreadPool.QueueUserWorkItem(delegate
            {
                FontFamily[] families = FontFamily.Families;
                faceNames = new string[families.Length];
                for (int i = 0; i < families.Length; i++)
                    faceNames[i] = families[i].Name;
                populated.Set();
            });
        }

        public static bool IsPopulated()
        {
            return populated.WaitOne(0);
        }

        public CustomFontPicker()
        {
            DropDownStyle = ComboBoxStyle.DropDownList;
        }

        /// <summary>
        /// The font of the chosen face at this control's size, or null when no face is chosen.
        /// Setting it chooses the font's face (null clears the choice).
        /// </summary>
        public Font SelectedFont
        {
            get { return SelectedItem == null ? null : new Font((string)SelectedItem, Font.Size); }
            set
            {
                if (value == null)
                    SelectedIndex = -1;
                else
                    SelectFontByName(value.Name);
            }
        }

        public void SelectFontByName(string name)
        {
            Populate();
            SelectedItem = name;
        }

        private void Populate()
        {
            if (Items.Count > 0)
                return;
            populated.WaitOne();
            Items.AddRange(faceNames);
        }

        protected override void OnDropDown(System.EventArgs e)
        {
            Populate();
            base.OnDropDown(e);
        }
    }
}
