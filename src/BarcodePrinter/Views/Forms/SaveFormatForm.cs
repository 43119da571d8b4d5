using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace BarcodePrinter.Views.Forms
{
    /// <summary>
    /// Asks for the name a layout is saved under. The built-in formats' names are refused.
    /// </summary>
    public class SaveFormatForm : Form
    {
        public bool Save;
        private readonly TextBox txtName = new TextBox { Location = new Point(60, 12), Width = 240 };

        public string FormatName => txtName.Text.Trim();

        public SaveFormatForm()
        {
            ClientSize = new Size(315, 80);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            var ok = new Button { Text = "Save", Location = new Point(225, 45) };
            Controls.AddRange(new Control[] { new Label { Text = "Name", Location = new Point(10, 15), AutoSize = true }, txtName, ok });
            AcceptButton = ok;
            ok.Click += (s, e) =>
            {
                if (!IsValidName(FormatName))
                    return;
                Save = true;
                Close();
            };
        }

        /// <summary>
        /// A name for a new format file: not empty, a plain file name, and none of the built-in ones.
        /// Says why when it is not.
        /// </summary>
        public static bool IsValidName(string name)
        {
            string message = null;
            if (name.Length == 0 || name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 || name.IndexOfAny(new[] { '\\', '/', ':' }) >= 0)
                message = "Please enter a valid format name.";
            else if (new[] { "default30x20", "default30x25", "sample" }.Contains(name.ToLowerInvariant()))
                message = "\"" + name + "\" is a built-in format. Please choose another name.";
            if (message != null)
                MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            return message == null;
        }
    }
}
