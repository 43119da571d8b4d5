/*
 * The grid edits UserSettings.Instance directly, so each edit is live at once; the names of edited
 * properties are collected and decide on close whether the edits are saved or thrown away.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace BarcodePrinter.Views.Forms
{
    /// <summary>
    /// F1 settings: a property grid over the settings. OK saves the changed ones to Settings.xml and
    /// sets hasChanges; Cancel reloads the settings from the file.
    /// </summary>
    public class SettingsForm : Form
    {
        public bool hasChanges;
        private readonly List<string> changed = new List<string>();

        public SettingsForm()
        {
            Text = "Settings";
            ClientSize = new Size(460, 560);
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            var grid = new PropertyGrid { Dock = DockStyle.Top, Height = 510, ToolbarVisible = false, SelectedObject = UserSettings.Instance };
            var ok = new Button { Text = "OK", Location = new Point(280, 522), DialogResult = DialogResult.OK };
            var cancel = new Button { Text = "Cancel", Location = new Point(365, 522), DialogResult = DialogResult.Cancel };
            Controls.AddRange(new Control[] { grid, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;

            grid.PropertyValueChanged += (s, e) =>
            {
                // Each property name is kept once, however often it is edited.
                if (!changed.Contains(e.ChangedItem.PropertyDescriptor.Name))
                    changed.Add(e.ChangedItem.PropertyDescriptor.Name);
            };
            FormClosed += (s, e) =>
            {
                // OK with nothing edited counts as no change: hasChanges stays false, and the
                // settings are reloaded as on Cancel.
                if (DialogResult == DialogResult.OK && changed.Count > 0)
                {
                    UserSettings.Instance.Save(changed);
                    hasChanges = true;
                }
                else
                {
                    // Replacing the instance drops the grid's edits, since they were made on the
                    // old object.
                    UserSettings.Instance = new UserSettings();
                }
            };
        }
    }
}
