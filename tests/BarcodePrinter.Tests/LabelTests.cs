/*
 * Drives MainForm the way a user would: helpers click the product-info buttons, fill in the modal
 * dialogs that open through Dialogs, and read back the pending list, the two totals labels and the
 * label preview's controls. Each test opens its own MainForm with OpenMain, builds state through
 * SearchAndPick, Encode and Add, asserts through Rows, Totals and Text, and then disposes the
 * form. The expected names, prices, barcodes and branches are fixed values that the product data
 * behind the form must supply. Month lets the date part of OtherInformation match whenever the
 * tests run.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using BarcodePrinter.Models;
using BarcodePrinter.ViewModels;
using BarcodePrinter.Views;
using Cobainsoft.Windows.Forms;
using Xunit;

namespace BarcodePrinter.Tests
{
    /// <summary>Making labels in database mode, through MainForm and its ProductInfoControl.</summary>
    public class LabelTests : Ui
    {
        /// <summary>
        /// Two-digit month and year joined by a slash, read once when the class loads. Per the
        /// assertions, it is the start of OtherInformation for products found by search.
        /// </summary>
        private static readonly string Month = DateTime.Now.ToString("MM/yy");

        /// <summary>
        /// Searches through Search Product and picks the row of the product named; returns the names
        /// the search listed.
        /// </summary>
        internal static List<string> SearchAndPick(MainForm main, string text, string product, string searchBy = null)
        {
            // Every listed Product value is collected before any pick. An empty or unmatched
            // product name therefore still returns the full list, as the barcode search test
            // relies on.
            var listed = new List<string>();
            Dialogs(() => main.ProductInfoControl.btnSearchProduct.PerformClick(), form =>
            {
                form.Controls.OfType<TextBox>().Single().Text = text;
                if (searchBy != null)
                    form.Controls.OfType<ComboBox>().Single().SelectedItem = searchBy;
                Press(form, "Search");
                var grid = form.Controls.OfType<DataGridView>().Single();
                listed.AddRange(grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["Product"].Value.ToString()));
                // The match is exact and case-sensitive. When no row matches, nothing is
                // double-clicked and no product is chosen.
                var row = grid.Rows.Cast<DataGridViewRow>().FirstOrDefault(r => r.Cells["Product"].Value.ToString() == product);
                if (row == null)
                    return;
                // The current cell is set to the row's Barcode cell, then the double-click is
                // raised with that same column and row. OnCellDoubleClick is protected, so it is
                // reached by name through Invoke.
                grid.CurrentCell = row.Cells["Barcode"];
                Invoke(grid, "OnCellDoubleClick", new DataGridViewCellEventArgs(grid.CurrentCell.ColumnIndex, row.Index));
            });
            return listed;
        }

        internal static List<string> Add(MainForm main, int count)
        {
            // The print count must be set before the click, because Add and Save take it from this
            // box.
            Field<NumericUpDown>(main.ProductInfoControl, "numPrintCount").Value = count;
            // Returns the texts of the dialogs shown, empty when the label goes in without one.
            // Yes is pressed only on dialogs that offer it, which answers the overwrite prompt.
            return Dialogs(() => main.ProductInfoControl.btnAdd.PerformClick(), form => { if (form.Controls.OfType<Button>().Any(b => b.Text == "Yes")) Press(form, "Yes"); });
        }

        /// <summary>Fills Encode Product's boxes in order (name, price, barcode, other info) and presses OK.</summary>
        internal static void Encode(MainForm main, params string[] fields)
        {
            Dialogs(() => main.ProductInfoControl.btnEncodeProduct.PerformClick(), form =>
            {
                // Fields fill the text boxes by index, in the order the dialog's Controls holds
                // them. Passing more fields than there are boxes throws.
                var boxes = form.Controls.OfType<TextBox>().ToList();
                for (int i = 0; i < fields.Length; i++)
                    boxes[i].Text = fields[i];
                Press(form, "OK");
            });
        }

        /// <summary>
        /// Single throws when no preview control, or more than one, has the name.
        /// </summary>
        internal static string Text(BarcodeLabelVM label, string name) => label.LabelControlList.Single(c => c.Name == name).Text;

        /// <summary>
        /// Each pending row becomes a pair: product name and print count.
        /// </summary>
        internal static string[][] Rows(MainForm main) =>
            Field<ListView>(main, "PendingProductsListView").Items.Cast<ListViewItem>().Select(i => new[] { i.SubItems[0].Text, i.SubItems[1].Text }).ToArray();

        /// <summary>
        /// Gives "total/vacant". The expected figures fit vacant = 3 − total mod 3: 4 labels give
        /// 4/2, 5 give 5/1, 2 give 2/1, and none give 0/3.
        /// </summary>
        private static string Totals(MainForm main) => Field<Label>(main, "lblTotalPrintCountDisplay").Text + "/" + Field<Label>(main, "lblVacantDisplay").Text;

        private static void Select(MainForm main, int row)
        {
            Field<ListView>(main, "PendingProductsListView").Items[row].Selected = true;
            Settle(100);
        }

        [Fact]
        public void SearchProduct_ListsTheMatchesAndThePickedProductShowsOnTheLabel()
        {
            var main = OpenMain();

            var listed = SearchAndPick(main, "milk", "Fresh Milk 1L");

            Assert.Equal(new[] { "Chocolate Bar", "Fresh Milk 1L" }, listed);
            Assert.Equal("Fresh Milk 1L", Text(main.BarcodeLabelVM, "ProductName"));
            Assert.Equal("P75.00", Text(main.BarcodeLabelVM, "ProductPrice"));
            Assert.Equal(Month + " 0012 1017 KRKE", Text(main.BarcodeLabelVM, "OtherInformation"));
            Assert.Equal("MAIN", Text(main.BarcodeLabelVM, "BranchCode"));
            Assert.Equal("480001234567", main.BarcodeLabelVM.LabelControlList.OfType<BarcodeControl>().Single().Data);
            main.Dispose();
        }

        [Fact]
        public void SearchProduct_ByBarcodeFindsTheProductOnlyByItsBarcodes()
        {
            var main = OpenMain();

            // A full barcode with Barcode as the search field finds its product, while a word from
            // the product's name finds nothing. The empty product name means only the list is
            // checked.
            Assert.Equal(new[] { "Orange Juice 500ml" }, SearchAndPick(main, "4800012345687", "", "Barcode"));
            Assert.Empty(SearchAndPick(main, "juice", "", "Barcode"));
            main.Dispose();
        }

        [Fact]
        public void Add_ListsTheLabelWithTotalPrintCountAndVacant()
        {
            var main = OpenMain();
            SearchAndPick(main, "milk", "Fresh Milk 1L");

            // A new product is added without any dialog.
            Assert.Empty(Add(main, 4));

            Assert.Equal(new[] { new[] { "Fresh Milk 1L", "4" } }, Rows(main));
            Assert.Equal("4/2", Totals(main));
            // After Add the preview falls back to its placeholder name.
            Assert.Equal("Product Name", Text(main.BarcodeLabelVM, "ProductName"));
            main.Dispose();
        }

        [Fact]
        public void EditRow_SaveUpdatesItAndCancelRestoresIt()
        {
            var main = OpenMain();
            SearchAndPick(main, "milk", "Fresh Milk 1L");
            Add(main, 3);

            // Selecting a pending row switches to editing: the button reads Save and Search
            // Product is disabled until the edit ends.
            Select(main, 0);
            Assert.Equal("Save", main.ProductInfoControl.btnAdd.Text);
            Assert.False(main.ProductInfoControl.btnSearchProduct.Enabled);
            // In editing, Add saves over the selected row instead of appending, so there is still
            // one row, now with count 5, and the button returns to Add.
            Add(main, 5);
            Assert.Equal(new[] { new[] { "Fresh Milk 1L", "5" } }, Rows(main));
            Assert.Equal("5/1", Totals(main));
            Assert.Equal("Add", main.ProductInfoControl.btnAdd.Text);

            Select(main, 0);
            main.BarcodeLabelVM.LabelTextVM.OtherInformation = "changed";
            main.BarcodeLabelVM.LabelTextVM.ProductName = "changed";
            // The edited row's view model is kept before Cancel, because the assertions check that
            // object. Its text fields go back to their saved values and it keeps the saved count
            // of 5.
            BarcodeLabelVM edited = main.BarcodeLabelVM;
            main.ProductInfoControl.btnCancel.PerformClick();

            Assert.Equal(Month + " 0012 1017 KRKE", edited.LabelTextVM.OtherInformation);
            Assert.Equal("Fresh Milk 1L", edited.LabelTextVM.ProductName);
            Assert.Equal(5, edited.PrintCount);
            main.Dispose();
        }

        [Fact]
        public void DeleteAndClearList_EmptyThePendingList()
        {
            var main = OpenMain();
            SearchAndPick(main, "milk", "Fresh Milk 1L");
            Add(main, 1);
            SearchAndPick(main, "chips", "Potato Chips 60g");
            Add(main, 2);

            Select(main, 0);
            Field<Button>(main, "btnDelete").PerformClick();
            Assert.Equal(new[] { new[] { "Potato Chips 60g", "2" } }, Rows(main));
            Assert.Equal("2/1", Totals(main));

            // Clear first asks for confirmation. Answering Yes empties the list and resets the
            // totals to 0/3.
            var seen = Dialogs(() => Field<Button>(main, "btnClear").PerformClick(), form => Press(form, "Yes"));
            Assert.Equal(new[] { "Clear all Barcode?" }, seen);
            Assert.Empty(Rows(main));
            Assert.Equal("0/3", Totals(main));
            main.Dispose();
        }

        [Fact]
        public void AddingTheSameBarcodeAgain_AsksToOverwrite()
        {
            var main = OpenMain();
            SearchAndPick(main, "milk", "Fresh Milk 1L");
            Add(main, 1);
            SearchAndPick(main, "milk", "Fresh Milk 1L");

            // The same barcode again brings up the overwrite prompt, which Add answers Yes. The
            // existing row takes the new count of 6 instead of a second row being added.
            var seen = Add(main, 6);

            Assert.Equal(new[] { "Barcode already existed. Do you want to overwrite it?" }, seen);
            Assert.Equal(new[] { new[] { "Fresh Milk 1L", "6" } }, Rows(main));
            main.Dispose();
        }

        [Fact]
        public void ALabelWithoutAProduct_IsNotAdded()
        {
            var main = OpenMain();

            // With no product chosen, Add shows a message and lists nothing.
            var seen = Add(main, 2);

            Assert.Equal(new[] { "Please choose a product first." }, seen);
            Assert.Empty(Rows(main));
            main.Dispose();
        }

        [Fact]
        public void EncodeProduct_AddsAProductTypedByHand()
        {
            var main = OpenMain();

            // The fields go in as name, price, barcode and other information. The price 150 shows
            // as P150.00 on the label.
            Encode(main, "Home Made Jam", "150", "200000000019", "JAM-01");
            Add(main, 2);

            Assert.Equal(new[] { new[] { "Home Made Jam", "2" } }, Rows(main));
            Select(main, 0);
            Assert.Equal("P150.00", Text(main.BarcodeLabelVM, "ProductPrice"));
            Assert.Equal("JAM-01", Text(main.BarcodeLabelVM, "OtherInformation"));
            Assert.Equal("200000000019", main.BarcodeLabelVM.LabelTextVM.Data);
            main.Dispose();
        }

        [Fact]
        public void AnotherBranch_RepricesThePendingLabels()
        {
            var main = OpenMain();
            SearchAndPick(main, "milk", "Fresh Milk 1L");
            Add(main, 1);
            var branches = Field<ComboBox>(main, "cbBranchList");

            // Choosing branch 11 reprices the labels already pending: the milk row moves from
            // P75.00 to P79.00 and its branch code becomes NORTH.
            branches.SelectedItem = branches.Items.Cast<Branch>().Single(b => b.BranchId == 11);

            Select(main, 0);
            Assert.Equal("P79.00", Text(main.BarcodeLabelVM, "ProductPrice"));
            Assert.Equal("NORTH", Text(main.BarcodeLabelVM, "BranchCode"));
            main.Dispose();
        }

        [Fact]
        public void Zoom_RescalesThePreview()
        {
            var main = OpenMain();
            var name = main.BarcodeLabelVM.LabelControlList.Single(c => c.Name == "ProductName");
            // The size before zooming is kept so that the scaled size can be compared against
            // three times each side.
            var size = name.Size;

            // A zoom of 300 triples each preview control. The panel keeps its zoomed size even
            // after a label is added afterwards.
            Field<NumericUpDown>(main, "scaleNumUpDown").Value = 300;

            Assert.Equal(new System.Drawing.Size(size.Width * 3, size.Height * 3), name.Size);
            Assert.Equal(new System.Drawing.Size(360, 240), main.BarcodeLayoutControl.panel.Size);
            SearchAndPick(main, "milk", "Fresh Milk 1L");
            Add(main, 1);
            Assert.Equal(new System.Drawing.Size(360, 240), main.BarcodeLayoutControl.panel.Size);
            main.Dispose();
        }
    }
}
