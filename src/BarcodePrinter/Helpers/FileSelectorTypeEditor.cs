/*
 * Lets a property grid pick a label format through a modal file dialog that opens in the Formats
 * folder beside the executable, and stores only the chosen file's base name.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.IO;
using System.Windows.Forms;

namespace BarcodePrinter.Helpers
{
    /// <summary>
    /// Picks a label format file in Formats; the value is its name without ".json".
    /// </summary>
    public class FileSelectorTypeEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            using (var dialog = new OpenFileDialog { Filter = @"Json File (*.json)|*.json", CheckFileExists = true, InitialDirectory = Path.Combine(Application.StartupPath, "Formats") })
            {
                // Cancelling keeps the old value; picking Formats\big.json gives "big".
                return dialog.ShowDialog() == DialogResult.OK ? Path.GetFileNameWithoutExtension(dialog.FileName) : value;
            }
        }
    }
}
