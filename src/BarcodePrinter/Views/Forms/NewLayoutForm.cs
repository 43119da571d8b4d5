/*
 * Builds a fixed dialog in code with a name box and two millimetre spinners; its caller reads Save
 * and the three properties after it closes. Save turns true only when Create is clicked with a
 * name that SaveFormatForm.IsValidName accepts.
 */
using System.Drawing;
using System.Windows.Forms;

namespace BarcodePrinter.Views.Forms
{
    /// <summary>
    /// Asks for a new layout's name and its label size in millimetres. LayoutWidth and LayoutHeight
    /// are in the layout's units, 4 to the millimetre (a ZPL printer's 8 dots per millimetre, halved).
    /// </summary>
    public class NewLayoutForm : Form
    {
        public bool Save;
        private readonly TextBox txtName = new TextBox { Location = new Point(120, 12), Width = 180 };
        /// <summary>
        /// 10 to 200 mm gives 40 to 800 layout units; the default 30 mm width becomes "120".
        /// </summary>
        private readonly NumericUpDown numWidth = new NumericUpDown { Location = new Point(120, 42), Width = 80, Minimum = 10, Maximum = 200, Value = 30 };
        private readonly NumericUpDown numHeight = new NumericUpDown { Location = new Point(120, 72), Width = 80, Minimum = 10, Maximum = 200, Value = 20 };

        public string FormatName => txtName.Text.Trim();
        /// <summary>
        /// The spinners have no decimal places, so the product is whole and the "0" format drops
        /// nothing.
        /// </summary>
        public string LayoutWidth => (numWidth.Value * 4).ToString("0");
        public string LayoutHeight => (numHeight.Value * 4).ToString("0");

        public NewLayoutForm()
        {
            Text = "New Layout";
            ClientSize = new Size(315, 145);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            var ok = new Button { Text = "Create", Location = new Point(225, 108) };
            Controls.AddRange(new Control[] {
                new Label { Text = "Name", Location = new Point(10, 15), AutoSize = true }, txtName,
                new Label { Text = "Width (mm)", Location = new Point(10, 45), AutoSize = true }, numWidth,
                new Label { Text = "Height (mm)", Location = new Point(10, 75), AutoSize = true }, numHeight, ok });
            AcceptButton = ok;
            ok.Click += (s, e) =>
            {
                // An invalid name leaves the dialog open; IsValidName has already shown why.
                if (!SaveFormatForm.IsValidName(FormatName))
                    return;
                Save = true;
                Close();
            };
        }
    }
}
