/*
 * Drops a NumericUpDown under the property grid row and returns its value as an int once the
 * drop-down closes; without the editor service the value is unchanged.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace BarcodePrinter.Helpers
{
    /// <summary>
    /// Edits Number Per Row in a drop-down number box from 1 to 3.
    /// </summary>
    public class NumericEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.DropDown;
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            var service = (IWindowsFormsEditorService)provider?.GetService(typeof(IWindowsFormsEditorService));
            if (service == null)
                return value;

            using (var box = new NumericUpDown { Minimum = 1, Maximum = 3 })
            {
                // Value throws outside Minimum..Maximum, so the old value is clamped first: 5
                // becomes 3, and null or 0 becomes 1.
                box.Value = Math.Max(box.Minimum, Math.Min(box.Maximum, Convert.ToDecimal(value)));
                service.DropDownControl(box);
                return (int)box.Value;
            }
        }
    }
}
