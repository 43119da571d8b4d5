/*
 * Shows a flags enum value as a drop-down checked list built by reflection from the enum's public
 * fields, then rebuilds the value from the checked items when the drop-down closes. Without the
 * editor service or a value, the value comes back unchanged.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using BarcodePrinter.Enums;

namespace BarcodePrinter.Helpers
{
    /// <summary>
    /// Edits a [Flags] enum as a drop-down check list of its single flags, shown by their
    /// Description. A [Required] flag stays checked.
    /// </summary>
    public class FlagEnumUIEditor : UITypeEditor
    {
        private class Flag
        {
            public int Value;
            public string Text;
            public bool Required;
            public override string ToString() => Text;
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.DropDown;
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            var service = (IWindowsFormsEditorService)provider?.GetService(typeof(IWindowsFormsEditorService));
            if (service == null || value == null)
                return value;

            Type type = value.GetType();
            int current = Convert.ToInt32(value);
            using (var list = new CheckedListBox { CheckOnClick = true, BorderStyle = BorderStyle.None })
            {
                foreach (FieldInfo field in type.GetFields(BindingFlags.Public | BindingFlags.Static))
                {
                    int flag = Convert.ToInt32(field.GetValue(null));
                    // Only single flags are listed; combinations such as All are left out.
                    if (flag == 0 || (flag & (flag - 1)) != 0)
                        continue;
                    var required = field.GetCustomAttribute<RequiredAttribute>() != null;
                    list.Items.Add(new Flag { Value = flag, Text = field.GetCustomAttribute<DescriptionAttribute>()?.Description ?? field.Name, Required = required },
                        required || (current & flag) == flag);
                }
                // A Required item is forced back to checked whenever the user unchecks it, so its
                // bit is always in the result.
                list.ItemCheck += (s, e) =>
                {
                    if (((Flag)list.Items[e.Index]).Required)
                        e.NewValue = CheckState.Checked;
                };
                service.DropDownControl(list);
                // Each checked value is a distinct single bit, so their sum equals their OR;
                // checking 1 and 4 gives 5.
                return Enum.ToObject(type, list.CheckedItems.Cast<Flag>().Sum(f => f.Value));
            }
        }
    }
}
