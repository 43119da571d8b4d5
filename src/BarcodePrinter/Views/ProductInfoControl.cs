/*
 * Builds the label editor in code and keeps its fields and the current label's LabelTextVM in step
 * through hand-wired handlers, with the showing flag stopping echoes between them. BindObjects
 * must run after BarcodeLabelVM is set and before the fields are edited, since their handlers
 * write to the bound text. Setting ProductWid raises PropertyChanged;
 * ProductInfoControl_PropertyChanged has the handler signature but is not subscribed here, so
 * products load only once it is attached from outside. Search reads the web API or MySQL,
 * depending on UserSettings.UseWebApi.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Linq.Expressions;
using System.Threading.Tasks;
using System.Windows.Forms;
using BarcodePrinter.Enums;
using BarcodePrinter.Helpers;
using BarcodePrinter.Models;
using BarcodePrinter.Repositories;
using BarcodePrinter.ViewModels;
using MySql.Data.MySqlClient;

namespace BarcodePrinter.Views
{
    /// <summary>
    /// The editor of the current label under the preview: finds or encodes its product, edits its
    /// text and print count, and holds the Add/Save and Cancel buttons that MainForm handles.
    /// </summary>
    public class ProductInfoControl : UserControl, INotifyPropertyChanged
    {
        /// <summary>
        /// Public so the owning form can handle their clicks; only the two product buttons are
        /// wired in this control.
        /// </summary>
        public Button btnSearchProduct;
        public Button btnEncodeProduct;
        public Button btnAdd;
        public Button btnCancel;
        private TextBox txtProductName;
        private TextBox txtPrice;
        private TextBox txtOtherInfo;
        private CheckBox chkPackage;
        private NumericUpDown numPrintCount;

        public BarcodeLabelVM BarcodeLabelVM { get; set; }
        /// <summary>
        /// The LabelTextVM this editor is subscribed to, kept so BindObjects can unsubscribe it
        /// when another label is bound.
        /// </summary>
        private LabelTextVM boundText;
        /// <summary>
        /// True while LabelText_PropertyChanged copies the label into the fields, so the change
        /// events those writes raise do not send the same values back.
        /// </summary>
        private bool showing;

        /// <summary>
        /// The label's values when its product was loaded, which Cancel puts back.
        /// </summary>
        public bool PrevHasPackage { get; private set; }
        public string PrevOtherInfo { get; private set; }
        public string PrevPrice { get; private set; }

        private long productWid;
        /// <summary>
        /// The product of the label being edited; 0 for a blank label. Every assignment raises
        /// PropertyChanged.
        /// </summary>
        public long ProductWid
        {
            get { return productWid; }
            set
            {
                // No equality check: assigning the current id again still raises the event and
                // takes a fresh Cancel snapshot.
                productWid = value;
                OnPropertyChanged(() => ProductWid);
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(Expression<Func<object>> property)
        {
            // ProductInfoControl_PropertyChanged matches the string "ProductWid", so the name
            // Utilities.Name gives for the expression must equal it.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(Utilities.Name(property)));
        }

        public ProductInfoControl()
        {
            Size = new Size(305, 260);
            btnSearchProduct = new Button { Text = "Search Product", Location = new Point(0, 5), Size = new Size(150, 32), BackColor = Color.White };
            btnEncodeProduct = new Button { Text = "Encode Product", Location = new Point(155, 5), Size = new Size(150, 32), BackColor = Color.White };
            txtProductName = AddField("Product Name", 47);
            txtPrice = AddField("Price", 77);
            txtOtherInfo = AddField("Other Info", 107);
            chkPackage = new CheckBox { Text = "Package", Location = new Point(0, 137), AutoSize = true, ForeColor = Color.White, Enabled = false };
            // Minimum stays at the default 0, so a count of 0 can be entered;
            // BarcodeLabelVM.Validate refuses it when printing.
            numPrintCount = new NumericUpDown { Location = new Point(240, 137), Width = 65, Maximum = 9999 };
            btnAdd = new Button { Text = "Add", Location = new Point(0, 180), Size = new Size(150, 40), BackColor = Color.White };
            // It starts hidden and disabled; this control only hides it again, for a blank label.
            btnCancel = new Button { Text = "Cancel", Location = new Point(155, 180), Size = new Size(150, 40), BackColor = Color.White, Visible = false, Enabled = false };
            Controls.AddRange(new Control[] { btnSearchProduct, btnEncodeProduct, chkPackage, numPrintCount, btnAdd, btnCancel,
                new Label { Text = "Print Count", Location = new Point(150, 140), AutoSize = true, ForeColor = Color.White } });

            txtPrice.KeyPress += (s, e) => e.Handled = Utilities.NumberTextBoxHandler(s, e);
            // Each field writes to the bound text only when the user changed it, not when
            // LabelText_PropertyChanged did.
            txtProductName.TextChanged += (s, e) => { if (!showing) boundText.ProductName = txtProductName.Text; };
            txtPrice.TextChanged += (s, e) => { if (!showing) boundText.EditableProductPrice = txtPrice.Text; };
            txtOtherInfo.TextChanged += (s, e) => { if (!showing) boundText.OtherInformation = txtOtherInfo.Text; };
            chkPackage.CheckedChanged += (s, e) => { if (!showing) boundText.IsPackageSelected = chkPackage.Checked; };
            numPrintCount.ValueChanged += (s, e) => { if (!showing) BarcodeLabelVM.PrintCount = (int)numPrintCount.Value; };
            btnSearchProduct.Click += btnSearchProduct_Click;
            btnEncodeProduct.Click += btnEncodeProduct_Click;
        }

        private TextBox AddField(string caption, int top)
        {
            var box = new TextBox { Location = new Point(100, top), Width = 205 };
            // The caption sits 3 pixels lower than the box to line up with its text.
            Controls.Add(new Label { Text = caption, Location = new Point(0, top + 3), AutoSize = true, ForeColor = Color.White });
            Controls.Add(box);
            return box;
        }

        /// <summary>
        /// Binds the editor to the current label: it shows the label's text as it changes and writes
        /// what is typed back. Wired by hand, as Mono's data bindings ignore INotifyPropertyChanged and
        /// keep writing to a source after they are cleared.
        /// </summary>
        public void BindObjects()
        {
            // Unsubscribing first stops a previous label's changes from overwriting the fields.
            if (boundText != null)
                boundText.PropertyChanged -= LabelText_PropertyChanged;
            boundText = BarcodeLabelVM.LabelTextVM;
            boundText.PropertyChanged += LabelText_PropertyChanged;
            // A null event argument is fine, as the handler ignores it; the call fills the fields
            // at once.
            LabelText_PropertyChanged(boundText, null);
            // Read on each bind, so a changed EditablePrice setting applies from the next bind.
            txtPrice.ReadOnly = !UserSettings.Instance.EditablePrice;
        }

        private void LabelText_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            showing = true;
            // Only differing text is assigned, so the box being typed in is not reset and keeps
            // its caret.
            if (txtProductName.Text != boundText.ProductName) txtProductName.Text = boundText.ProductName;
            if (txtPrice.Text != boundText.EditableProductPrice) txtPrice.Text = boundText.EditableProductPrice;
            if (txtOtherInfo.Text != boundText.OtherInformation) txtOtherInfo.Text = boundText.OtherInformation;
            chkPackage.Checked = boundText.IsPackageSelected;
            // Value throws outside 0..9999, so the count is clamped first: 12000 shows as 9999.
            numPrintCount.Value = Math.Min(numPrintCount.Maximum, Math.Max(0, BarcodeLabelVM.PrintCount));
            showing = false;
        }

        /// <summary>
        /// Loads the product ProductWid names into the label unless the label already holds it, and
        /// keeps the values Cancel restores. A blank label puts the buttons back for adding.
        /// </summary>
        public void ProductInfoControl_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only ProductWid changes matter, and nothing can load before a label is set.
            if (e.PropertyName != "ProductWid" || BarcodeLabelVM == null)
                return;

            if (ProductWid == 0)
            {
                btnAdd.Text = "Add";
                btnCancel.Visible = btnCancel.Enabled = false;
                btnSearchProduct.Enabled = true;
            }
            else if (BarcodeLabelVM.LabelTextVM.Product.ProductId != ProductWid)
            {
                BarcodeLabelVM.UpdateLabelText(ProductWid);
            }

            // The snapshot is taken in every case, blank label included, after any reload, so it
            // holds the loaded values.
            LabelTextVM text = BarcodeLabelVM.LabelTextVM;
            PrevHasPackage = text.IsPackageSelected;
            PrevOtherInfo = text.OtherInformation;
            PrevPrice = text.EditableProductPrice;
            // Package can be toggled only when the product has a package.
            chkPackage.Enabled = text.Product.HasPackage;
        }

        private void btnSearchProduct_Click(object sender, EventArgs e)
        {
            // Stays 0 unless a row is picked, which the check after the dialog relies on.
            long picked = 0;
            using (var form = new Form { Text = "Search Product", ClientSize = new Size(760, 440), StartPosition = FormStartPosition.CenterParent, MinimizeBox = false, MaximizeBox = false })
            {
                var txtSearch = new TextBox { Location = new Point(10, 12), Width = 380 };
                var cbSearchBy = new ComboBox { Location = new Point(400, 11), Width = 170, DropDownStyle = ComboBoxStyle.DropDownList };
                var btnFind = new Button { Text = "Search", Location = new Point(580, 10), Width = 80 };
                var grid = new DataGridView
                {
                    Location = new Point(10, 45), Size = new Size(740, 385), ReadOnly = true, MultiSelect = false, AllowUserToAddRows = false,
                    RowHeadersVisible = false, SelectionMode = DataGridViewSelectionMode.FullRowSelect, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                };
                var converter = new EnumerationConverter(typeof(InitialSearchBy));
                foreach (InitialSearchBy by in Enum.GetValues(typeof(InitialSearchBy)))
                    cbSearchBy.Items.Add(converter.ConvertTo(null, null, by, typeof(string)));
                // The index is the enum value, and the items were added in enum value order, so
                // this needs values 0, 1, 2 and on with no gaps; the same holds for the cast in
                // find.
                cbSearchBy.SelectedIndex = (int)UserSettings.Instance.InitialSearchBy;

                // Each search replaces the data source; the grid then generates its columns, which
                // ShowSearchColumns hides or shows.
                Action find = () =>
                {
                    grid.DataSource = SearchProducts(txtSearch.Text.Trim(), (InitialSearchBy)cbSearchBy.SelectedIndex);
                    ShowSearchColumns(grid);
                };
                Action pick = () =>
                {
                    if (grid.CurrentRow == null)
                        return;
                    // Needs a column named Wid, which the SQL query aliases; it stays readable
                    // although ShowSearchColumns hides it.
                    picked = Convert.ToInt64(grid.CurrentRow.Cells["Wid"].Value);
                    form.DialogResult = DialogResult.OK;
                };
                btnFind.Click += (s, a) => find();
                txtSearch.KeyDown += (s, a) => { if (a.KeyCode == Keys.Enter) { a.SuppressKeyPress = true; find(); } };
                grid.CellDoubleClick += (s, a) => { if (a.RowIndex >= 0) pick(); };
                grid.KeyDown += (s, a) => { if (a.KeyCode == Keys.Enter) { a.Handled = true; pick(); } };
                form.Controls.AddRange(new Control[] { txtSearch, cbSearchBy, btnFind, grid });

                // Closing the dialog without a pick leaves the label as it was.
                if (form.ShowDialog(FindForm()) != DialogResult.OK || picked == 0)
                    return;
            }

            // In web mode a product is read from the cache of products in use, so the pick joins it.
            if (UserSettings.UseWebApi)
                ProductsController.Add(ProductsController.GetSelectedProductInfo(picked));
            // Set last, so in web mode the product is already in that cache when a load runs.
            ProductWid = picked;
        }

        /// <summary>
        /// Products matching the text in the chosen field, with the ProductSearch columns.
        /// </summary>
        private DataTable SearchProducts(string text, InitialSearchBy searchBy)
        {
            if (UserSettings.UseWebApi)
            {
                // The search runs on a pool thread while the UI thread waits on Result, so the
                // window does not respond until it finishes.
                DataTable found = Task.Run(() => ProductsController.SearchProducts(text, searchBy)).Result;
                if (found == null)
                    MessageBox.Show("Product Not Found!.");
                // A null table empties the grid, and ShowSearchColumns then finds no columns.
                return found;
            }

            var fields = new Dictionary<InitialSearchBy, string[]>
            {
                { InitialSearchBy.Barcode, new[] { "P.`barcode`", "P.`clientbarcode`" } },
                { InitialSearchBy.StockNo, new[] { "P.`stockno`" } },
                { InitialSearchBy.ProductName, new[] { "P.`product`" } },
                { InitialSearchBy.Description, new[] { "P.`description`" } },
                { InitialSearchBy.ChineseName, new[] { "P.`chinesename`" } }
            };
            // All joins every column: text "ab" tests the six columns with LIKE '%ab%' joined by
            // OR.
            IEnumerable<string> columns = searchBy == InitialSearchBy.All ? fields.Values.SelectMany(f => f) : fields[searchBy];
            string barcode = UserSettings.Instance.BarcodeDataType == BarcodeDataType.ClientBarcode ? "P.`clientbarcode`" : "P.`barcode`";
            // The Cost column shows the wholesale price when the printed price type is
            // WholeSalePrice, else the purchase price.
            string cost = UserSettings.Instance.PrintedPriceType == PriceType.WholeSalePrice ? "BP.`wholesaleprice`" : "BP.`purchaseprice`";

            // The LEFT JOIN keeps products with no price row for the label's branch, and COALESCE
            // shows them at 0; only products with show and status 1 appear, at most 100, by name.
            // The text is a parameter, but % or _ in it still act as wildcards, and empty text
            // matches every product.
            return MySQLHelper.GetDataTable($@"SELECT P.`wid` AS 'Wid', P.`stockno` AS 'StockNo', {barcode} AS 'Barcode', P.`product` AS 'Product',
                    P.`chinesename` AS 'ChineseName', P.`description` AS 'Description', COALESCE({cost}, 0) AS 'Cost',
                    COALESCE(BP.`sellingprice`, 0) AS 'SellingPrice', P.`bigqty` AS 'BigQuantity'
                FROM `product` AS P
                LEFT JOIN `branchprice` AS BP ON BP.`productid` = P.`wid` AND BP.`branchid` = @branch
                WHERE P.`show` = 1 AND P.`status` = 1 AND ({string.Join(" OR ", columns.Select(c => c + " LIKE @text"))})
                ORDER BY P.`product`
                LIMIT 100",
                new MySqlParameter("@branch", BarcodeLabelVM.LabelTextVM.Branch.BranchId),
                new MySqlParameter("@text", "%" + text + "%"));
        }

        /// <summary>
        /// Shows the columns the Product Search Columns setting names; the barcode always.
        /// </summary>
        private static void ShowSearchColumns(DataGridView grid)
        {
            var flags = new Dictionary<string, ProductSearchColumns>
            {
                { "Barcode", ProductSearchColumns.BarcodeColumn }, { "Product", ProductSearchColumns.ProductNameColumn },
                { "ChineseName", ProductSearchColumns.ChineseNameColumn }, { "Description", ProductSearchColumns.DescriptionColumn },
                { "Cost", ProductSearchColumns.CostColumn }, { "SellingPrice", ProductSearchColumns.SellingPriceColumn },
                { "BigQuantity", ProductSearchColumns.BigQuantityColumn }
            };
            // Columns missing from the map, such as Wid and StockNo, are always hidden.
            foreach (DataGridViewColumn column in grid.Columns)
                column.Visible = flags.TryGetValue(column.Name, out var flag)
                    && (flag == ProductSearchColumns.BarcodeColumn || UserSettings.Instance.ProductSearchColumns.HasFlag(flag));
        }

        /// <summary>
        /// A product typed by hand: name, price, barcode and other information.
        /// </summary>
        private void btnEncodeProduct_Click(object sender, EventArgs e)
        {
            using (var form = new Form { Text = "Encode Product", ClientSize = new Size(320, 180), FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterParent, MinimizeBox = false, MaximizeBox = false })
            {
                // Adds a caption and a text box to the dialog at the given top and returns the
                // box.
                Func<string, int, TextBox> field = (caption, top) =>
                {
                    var box = new TextBox { Location = new Point(100, top), Width = 210 };
                    form.Controls.Add(new Label { Text = caption, Location = new Point(10, top + 3), AutoSize = true });
                    form.Controls.Add(box);
                    return box;
                };
                TextBox name = field("Product Name", 10), price = field("Price", 40), barcode = field("Barcode", 70), otherInfo = field("Other Info", 100);
                price.KeyPress += (s, a) => a.Handled = Utilities.NumberTextBoxHandler(s, a);
                var ok = new Button { Text = "OK", Location = new Point(230, 140), DialogResult = DialogResult.OK };
                form.Controls.Add(ok);
                form.AcceptButton = ok;

                if (form.ShowDialog(FindForm()) != DialogResult.OK)
                    return;
                // Checked after the dialog closes, so a missing name or barcode, or a price that
                // does not parse in the current culture, drops every entry and the dialog must be
                // filled in again.
                if (name.Text.Trim() == "" || barcode.Text.Trim() == "" || !decimal.TryParse(price.Text, out decimal value))
                {
                    MessageBox.Show("Please enter the product name, price and barcode.", Application.ProductName);
                    return;
                }
                BarcodeLabelVM.LabelTextVM.Update(new Product(name.Text.Trim(), BarcodeLabelVM.LabelTextVM.Branch.BranchCode, value, barcode.Text.Trim(), otherInfo.Text.Trim()));
            }
            // Runs only after a successful encode; if the new Product's id is 0, the blank-label
            // path runs and resets the buttons.
            ProductWid = BarcodeLabelVM.LabelTextVM.Product.ProductId;
        }
    }
}
