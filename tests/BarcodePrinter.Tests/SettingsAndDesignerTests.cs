/*
 * Drives the settings dialog and the label designer as a user would. PropertyGrid entries are set
 * through their property descriptors and the grid's change event is raised by hand, and mouse
 * drags are played through the controls' protected handlers. Nested dialogs are answered by their
 * type or button text. Results are checked by reading the files back: a new UserSettings reads
 * Settings.xml, and a BarcodeFormatPack reads a saved format. The editor test calls the UI type
 * editors directly, with a service whose callback acts as the user on the drop-down control.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using BarcodePrinter.Enums;
using BarcodePrinter.Helpers;
using BarcodePrinter.Models;
using BarcodePrinter.Views.Forms;
using Xunit;

namespace BarcodePrinter.Tests
{
    /// <summary>F1 settings and the F2 label designer.</summary>
    public class SettingsAndDesignerTests : Ui
    {
        /// <summary>
        /// Settings.xml sits beside the test assembly, where Ui's constructor restores it before
        /// each test.
        /// </summary>
        private static readonly string SettingsFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.xml");

        /// <summary>
        /// Flattens a grid item tree depth first, each item before its children, so Edit can find
        /// nested properties in every category by label.
        /// </summary>
        private static IEnumerable<GridItem> Items(GridItem item) => new[] { item }.Concat(item.GridItems.Cast<GridItem>().SelectMany(Items));

        /// <summary>Sets a property in the grid as a user's edit does, raising PropertyValueChanged.</summary>
        private static void Edit(PropertyGrid grid, string label, object value)
        {
            // SelectedGridItem can be any item, so climbing to the root makes the search cover the
            // whole grid.
            GridItem root = grid.SelectedGridItem;
            while (root.Parent != null)
                root = root.Parent;
            // Category rows have labels but no property descriptor, so they are skipped even when
            // a label matches.
            GridItem item = Items(root).First(i => i.Label == label && i.PropertyDescriptor != null);
            object old = item.Value;
            item.PropertyDescriptor.SetValue(grid.SelectedObject, value);
            // SetValue alone raises no grid event, so the handler is invoked with the old value so
            // that the form's change tracking runs as it does after a user edit.
            Invoke(grid, "OnPropertyValueChanged", new PropertyValueChangedEventArgs(item, old));
        }

        [Fact]
        public void SettingsForm_OkSavesTheChangedSettings()
        {
            var form = new SettingsForm();

            Dialogs(() => form.ShowDialog(), f =>
            {
                var grid = f.Controls.OfType<PropertyGrid>().Single();
                Edit(grid, "Number Per Row (1-3)", 2);
                Edit(grid, "Price Currency", "$");
                Press(f, "OK");
            });

            // A fresh UserSettings shows the edits reached the file, and the password still reads
            // back as the plain value.
            Assert.True(form.hasChanges);
            var saved = new UserSettings();
            Assert.Equal(2, saved.NumberPerRow);
            Assert.Equal("$", saved.PriceCurrency);
            Assert.Equal("barcode", saved.Password);
        }

        [Fact]
        public void SettingsForm_CancelLeavesTheSettingsAsTheyWere()
        {
            string before = File.ReadAllText(SettingsFile);
            var form = new SettingsForm();

            Dialogs(() => form.ShowDialog(), f =>
            {
                Edit(f.Controls.OfType<PropertyGrid>().Single(), "Price Currency", "$");
                Press(f, "Cancel");
            });

            Assert.False(form.hasChanges);
            Assert.Equal("P", UserSettings.Instance.PriceCurrency);
            // Cancel must leave both the shared instance and the file untouched, so the whole text
            // is compared.
            Assert.Equal(before, File.ReadAllText(SettingsFile));
        }

        [Theory]
        [InlineData(false)]
        [InlineData(true)]
        public void Save_WritesASettingsFileOrSectionThatWasMissingAtStart(bool wholeFile)
        {
            // With wholeFile the file is deleted and the cached document cleared; otherwise only
            // the Printer element is renamed, so Save must write that section anew.
            if (wholeFile)
            {
                // As at a start without the file: no document was ever read.
                File.Delete(SettingsFile);
                // _xmlDoc is static, so without this it would keep the document read by an earlier
                // UserSettings.
                typeof(UserSettings).GetField("_xmlDoc", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static).SetValue(null, null);
            }
            else
                File.WriteAllText(SettingsFile, File.ReadAllText(SettingsFile).Replace("<Printer>", "<Old>").Replace("</Printer>", "</Old>"));
            UserSettings.Instance = new UserSettings();
            UserSettings.Instance.NumberPerRow = 2;

            UserSettings.Instance.Save(new List<string>());

            var saved = new UserSettings();
            // A new instance reporting GetIsFromFile shows that the file now exists and was read.
            Assert.True(saved.GetIsFromFile());
            Assert.Equal(2, saved.NumberPerRow);
        }

        /// <summary>
        /// Acts as the PropertyGrid's editor service. GetService returns this object only for
        /// IWindowsFormsEditorService, and DropDownControl hands the editor's control to User
        /// instead of showing it, so the test sets values synchronously.
        /// </summary>
        private class EditorService : IServiceProvider, IWindowsFormsEditorService
        {
            public Action<Control> User;
            public object GetService(Type serviceType) => serviceType == typeof(IWindowsFormsEditorService) ? this : null;
            public void DropDownControl(Control control) => User(control);
            public void CloseDropDown() { }
            public DialogResult ShowDialog(Form dialog) => DialogResult.Cancel;
        }

        [Fact]
        public void Editors_KeepNumberPerRowInRangeAndTheBarcodeColumnChecked()
        {
            var numbers = new EditorService { User = c => ((NumericUpDown)c).Value = 3 };
            // EditValue is given 9 and returns 3, the value User put into the NumericUpDown.
            Assert.Equal(3, new NumericEditor().EditValue(null, numbers, 9));

            var columns = new EditorService
            {
                User = c =>
                {
                    var list = (CheckedListBox)c;
                    for (int i = 0; i < list.Items.Count; i++)
                        list.SetItemChecked(i, list.Items[i].ToString() == "Chinese Name");
                }
            };
            // Starting from All, only Chinese Name is checked, yet the result also holds
            // BarcodeColumn, so the editor keeps the barcode column set.
            object value = new FlagEnumUIEditor().EditValue(null, columns, ProductSearchColumns.All);

            Assert.Equal(ProductSearchColumns.BarcodeColumn | ProductSearchColumns.ChineseNameColumn, value);
            var converter = new EnumerationConverter(typeof(ProductSearchColumns));
            // The converter must turn the flag combination into its string form and back to the
            // same value.
            Assert.Equal(value, converter.ConvertFrom(null, null, converter.ConvertTo(null, null, value, typeof(string))));
        }

        /// <summary>
        /// Hovers the control at the first point, presses there, moves through the others with the
        /// button down, and releases at the last.
        /// </summary>
        private static void Drag(Control control, params Point[] path)
        {
            Invoke(control, "OnMouseMove", new MouseEventArgs(MouseButtons.None, 0, path[0].X, path[0].Y, 0));
            Invoke(control, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, path[0].X, path[0].Y, 0));
            foreach (Point point in path.Skip(1))
                Invoke(control, "OnMouseMove", new MouseEventArgs(MouseButtons.Left, 0, point.X, point.Y, 0));
            Invoke(control, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, path.Last().X, path.Last().Y, 0));
        }

        [Fact]
        public void Designer_SavesAMovedAndResizedLabelUnderANewNameThatReadsBack()
        {
            var designer = new DesignerForm();
            Point moved = Point.Empty;

            var seen = Dialogs(() => designer.ShowDialog(), form =>
            {
                if (form is DesignerForm)
                {
                    var panel = Field<Views.BarcodeLayoutControl>(form, "_barcodeLayoutControl").panel;
                    var name = panel.Controls["ProductName"];
                    Invoke(name, "OnDoubleClick", EventArgs.Empty);
                    // The double-click selects the label for editing before the drag, and moved
                    // records where the drag left it, which the saved format must keep.
                    Drag(name, new Point(20, 6), new Point(22, 9));
                    moved = name.Location;
                    Edit(Field<PropertyGrid>(form, "propertyGridLabelEditor"), "Size", 9f);

                    var other = panel.Controls["OtherInformation"];
                    Invoke(other, "OnDoubleClick", EventArgs.Empty);
                    // Pressing at x 84 and releasing at 88 is expected to resize the label: the
                    // saved width is 88, while its location is set separately through the grid.
                    Drag(other, new Point(84, 5), new Point(86, 5), new Point(88, 5));
                    Edit(Field<PropertyGrid>(form, "propertyGridLabelEditor"), "Location", new Point(10, 60));
                    Field<Button>(form, "saveButton").PerformClick();
                }
                else if (form is SaveFormatForm)
                {
                    // The first name is refused as a built-in format, as the message in seen
                    // shows, so the same SaveFormatForm is given a second name.
                    form.Controls.OfType<TextBox>().Single().Text = "default30x20";
                    Press(form, "Save");
                    form.Controls.OfType<TextBox>().Single().Text = "Shop1";
                    Press(form, "Save");
                }
                else if (form.Controls.OfType<Button>().Any(b => b.Text == "Yes"))
                {
                    Press(form, "Yes");
                }
            });

            // The order is the save dialog, the refusal, then the default question answered Yes,
            // which sets RestartFlag and makes Shop1 the current pack.
            Assert.Equal(new[] { "DesignerForm", "SaveFormatForm", "\"default30x20\" is a built-in format. Please choose another name.", "Set new format as default?\nThis will require application to restart." }, seen);
            Assert.True(designer.RestartFlag);
            Assert.Equal("Shop1", designer.FormatPack);
            Assert.Equal(new Point(2, 4), moved);
            // Reading Shop1 back from disk proves that the move, font size, width and location
            // edits were all saved, at scale 1.
            BarcodeFormatPack saved = new BarcodeFormatPack("Shop1").PopulateLabels();
            BaseBarcodeLabelModel productName = saved.BaseBarcodeLabelModelList.Single(m => m.LabelType == LabelEnum.ProductName);
            Assert.Equal(1, saved.Scale);
            Assert.Equal(moved, productName.Location);
            Assert.Equal(9f, productName.Font.Size);
            BaseBarcodeLabelModel otherInformation = saved.BaseBarcodeLabelModelList.Single(m => m.LabelType == LabelEnum.OtherInformation);
            Assert.Equal(88, otherInformation.Width);
            Assert.Equal(new Point(10, 60), otherInformation.Location);
        }

        [Fact]
        public void Designer_ClosingWithUnsavedChangesAsksFirst()
        {
            var designer = new DesignerForm();
            int closes = 0;

            var seen = Dialogs(() => designer.ShowDialog(), form =>
            {
                if (form is DesignerForm)
                {
                    // The edit leaves unsaved changes, so each close asks first. The first answer
                    // No keeps the form visible, and the second close is answered Yes.
                    Edit(Field<PropertyGrid>(form, "propertyGridLabelEditor"), "Size", 9f);
                    closes++;
                    form.Close();
                    Assert.True(form.Visible);
                    closes++;
                    form.Close();
                }
                else
                {
                    // closes counts the close attempts, so each prompt gets the answer meant for
                    // it.
                    Press(form, closes == 1 ? "No" : "Yes");
                }
            });

            Assert.Equal(new[] { "DesignerForm", "Cancel changes?", "Cancel changes?" }, seen);
            Assert.False(designer.Visible);
        }

        [Fact]
        public void Designer_NewLayoutCopiesTheSampleAtTheGivenSizeAndOpensIt()
        {
            var designer = new DesignerForm();

            Dialogs(() => designer.ShowDialog(), form =>
            {
                if (form is DesignerForm)
                {
                    Field<Button>(form, "newLayoutButton").PerformClick();
                    Assert.Equal("Small", designer.FormatPack);
                    // The 40 and 30 entered in the dialog give a 160 × 120 panel, four times each,
                    // and the saved pack repeats this size.
                    Assert.Equal(new Size(160, 120), Field<Views.BarcodeLayoutControl>(form, "_barcodeLayoutControl").panel.Size);
                }
                else if (form is NewLayoutForm)
                {
                    form.Controls.OfType<TextBox>().Single().Text = "Small";
                    var sizes = form.Controls.OfType<NumericUpDown>().ToList();
                    sizes[0].Value = 40;
                    sizes[1].Value = 30;
                    Press(form, "Create");
                }
                else if (form.Controls.OfType<Button>().Any(b => b.Text == "Yes"))
                {
                    Press(form, "Yes");
                }
            });

            BarcodeFormatPack small = new BarcodeFormatPack("Small").PopulateLabels();
            Assert.Equal(160, small.PanelModel.Width);
            Assert.Equal(120, small.PanelModel.Height);
            // The new pack is read back from its file with the panel size and six labels.
            Assert.Equal(6, small.BaseBarcodeLabelModelList.Count);
        }
    }
}
