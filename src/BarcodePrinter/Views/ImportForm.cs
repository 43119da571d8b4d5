/*
 * Lets the user pick a purchase or stock-delivery source, search its transactions, and turn the
 * chosen transaction's product quantities into entries of BarcodeLabelList before closing. Typing
 * or Enter restarts keyDownTimer, and its tick starts backgroundWorker1. DoWork either posts
 * showImportDataGrid, which queries the local MySQL tables, to the UI thread, or runs
 * RequestTransactionInfo against ImportRepository when UserSettings.UseWebApi is set. The web path
 * leaves the found products in TransactionProducts, which SelectImportItem later reads. The local
 * path keeps each head's wid in a hidden grid column that SelectImportItem reads back. searchtxt
 * and selectedSrc copy control state so the worker thread can use it.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using BarcodePrinter.Helpers;
using BarcodePrinter.Models;
using BarcodePrinter.Repositories;
using BarcodePrinter.ViewModels;
using Newtonsoft.Json.Linq;
using static BarcodePrinter.Helpers.LogsHelper;
using static BarcodePrinter.UserSettings;
using Newtonsoft.Json;
using static BarcodePrinter.Repositories.ProductsController;
using System.Net.Http.Headers;
using System.Threading;
using System.Text.RegularExpressions;
using Task = System.Threading.Tasks.Task;
using static BarcodePrinter.Models.PurchaseInboundJson;
using static BarcodePrinter.ApiSyncSettings;

#endregion

namespace BarcodePrinter.Views
{
    public class ImportForm : Form
    {
        #region Local Variable

        /// <summary>
        /// Result of the dialog, filled just before Close. New quantities are merged into an
        /// existing entry with the same product id rather than added as a second label, so a
        /// product that appears twice yields one label with the summed PrintCount.
        /// </summary>
        public BindingList<BarcodeLabelVM> BarcodeLabelList = new BindingList<BarcodeLabelVM>();

        /// <summary>
        ///     TransactionProductsDictionary
        /// </summary>
        private Dictionary<Product, decimal> TransactionProducts;
        private Dictionary<long, decimal> ProductQty;

        /// <summary>
        /// Purchase inbound model
        /// </summary>
        PurchaseInboundJson _purchase;

        /// <summary>
        /// SynchronizationContext
        /// </summary>
        private SynchronizationContext context;

        /// <summary>
        /// Initialization of ImportRepository
        /// </summary>
        private ImportRepository repo;

        /// <summary>
        /// Search Transaction Text
        /// </summary>
        private string searchtxt;

        /// <summary>
        /// Import Source selectedIndex
        /// </summary>
        private int selectedSrc;
        #endregion

        public ImportForm()
        {
            InitializeComponent();
            // Combo indexes carry meaning. 0 and 1 exist in both modes. With the web API, 2 and 3
            // are inbound and outbound stock delivery, and the index is cast straight to
            // ImportRepository.ImportTransactionType. Locally, index 2 is the single stock
            // delivery source matched by showImportDataGrid and SelectImportItem.
            cbImportSource.Items.Add("Purchase Order");
            cbImportSource.Items.Add("Purchase Receive");

            /* Add stockdelivery filter to ImportSource combobox */
            if (UserSettings.UseWebApi)
            {
                cbImportSource.Items.Add("Stock Delivery Inbound");
                cbImportSource.Items.Add("Stock Delivery Outbound");
            }
            else cbImportSource.Items.Add("Stock Delivery");

            dgvImport.AutoGenerateColumns = false;
            // Setting the index raises SelectedIndexChanged, since the handler is wired in
            // InitializeComponent, so selectedSrc is already 0 here as well.
            cbImportSource.SelectedIndex = 0;
            txtImportSearch.Focus();

            // The base SynchronizationContext runs Send's callback directly on the calling thread.
            // UpdateUI called from the worker therefore finds InvokeRequired true and marshals
            // itself through BeginInvoke.
            context = new SynchronizationContext();

            // Starts empty, so choosing a row in web API mode before any successful search adds no
            // labels and just closes.
            TransactionProducts = new Dictionary<Product, decimal>();

            searchtxt = "";

            selectedSrc = 0;
        }

        /// <summary>
        ///     ShowItemDataGridView
        /// </summary>
        private void showImportDataGrid()
        {
            try
            {
                var column = "";
                var from = "";
                var where = "";
                var orderDate = "";

                // The index chooses the head table, the number column searched with LIKE, and the
                // date column for the one-month window. The column aliases must equal the
                // DataPropertyName of the designer columns, because AutoGenerateColumns is off and
                // binding is by name.
                if (cbImportSource.SelectedIndex == 0)
                {
                    column = @"H.`invoiceno` AS 'InvoiceNo', H.`orderdate` AS 'OrderDate'";
                    from = "`purchasehead` AS H";
                    where = "H.`invoiceno`";
                    orderDate = "H.`orderdate`";
                }
                else if (cbImportSource.SelectedIndex == 1)
                {
                    column = @"H.`drno` AS 'DrNo.', H.`datecreated` AS 'DateCreated'";
                    from = "`purchasereceivehead` AS H";
                    where = "H.`drno`";
                    orderDate = "H.`datecreated`";
                }
                else if (cbImportSource.SelectedIndex == 2)
                {
                    column = @"H.`invoiceno` AS 'InvoiceNo', H.`datecreated` AS 'DateCreated'";
                    from = "`stockdeliveryhead` AS H";
                    where = "H.`invoiceno`";
                    orderDate = "H.`datecreated`";
                }

                // Shows the two columns that this source's query actually returns.
                dgvImportColumnHandler(cbImportSource.SelectedIndex);

                var keyword = MySql.Data.MySqlClient.MySqlHelper.EscapeString(txtImportSearch.Text.Trim()); // prevent sql injection
                                                                              // ------------------------------------------------------------------------------------
                                                                              // Check if keyword is greater than 12 digits
                                                                              // ------------------------------------------------------------------------------------
                var regex = new Regex(@"^\d+$");

                // Only all-digit input is cut, for example "4800123456789" (13 digits) becomes
                // "480012345678". Writing it back raises TextChanged, which in local mode restarts
                // the timer once more. That repeat search sees 12 digits and leaves the text
                // alone. SelectAll lets the next keystroke replace the whole entry.
                if (regex.IsMatch(keyword) && keyword.Length > 12)
                {
                    keyword = keyword.Substring(0, 12); // truncate last digit
                    txtImportSearch.Text = keyword; // display the truncated id
                    txtImportSearch.SelectAll();
                }

                // Lists heads with show = 1 and status = 1 dated within the last month whose
                // number contains the keyword anywhere, sorted by wid. ImportWid feeds the hidden
                // dgvcImportWiD column used on selection.
                var dt = MySQLHelper.GetDataTable($@"SELECT
                        {column},
                        H.`wid` AS 'ImportWid'
                    FROM
                        {@from}
                    WHERE
                        H.`show` = 1
                        AND H.`status` = 1
                        AND {orderDate} > DATE_SUB(NOW(), INTERVAL 1 MONTH) 
                        AND {where} LIKE '%{keyword}%'
                    ORDER BY
                        H.`wid`");

                // Added without a type, so it holds strings "1", "2", and so on. It binds to
                // dgvcRowNumber, whose cells the arrow-key handler uses as the target cell.
                dt.Columns.Add("Row Number"); // add row number in datatable

                for (var i = 0; i < dt.Rows.Count; i++)
                    dt.Rows[i]["Row Number"] = i + 1;

                if (dt == null)
                    return;

                dgvImport.DataSource = dt;
            }
            catch (Exception ex)
            {
                Print("Failed selecting Import item.", ex.ToString());
                MessageBox.Show("Failed in selecting Import item!");
            }
        }


        /// <summary>
        /// Web API path, run on the worker thread through Wait. It builds a new repository for the
        /// chosen source, fetches the transaction matching searchtxt, replaces TransactionProducts
        /// with its product quantities and shows a one-row summary. Returns false and leaves the
        /// grid unchanged when nothing is found. Exceptions are rethrown, so they reach
        /// backgroundWorker1 and surface as the completion event's error, where only the spinner is
        /// hidden.
        /// </summary>
        private async System.Threading.Tasks.Task<bool> RequestTransactionInfo(int selectedSource)
        {
            List<IModel> Transaction = new List<IModel>();
            repo = new ImportRepository((ImportRepository.ImportTransactionType)selectedSource);

            try
            {
                var data = await repo.GetTransaction(searchtxt);

                if (data != null)
                {
                    TransactionProducts = await repo.GetPurchaseInboundProducts(data);
                    setProductDictionary(TransactionProducts.Keys.ToList());

                    var DateCreated = "";
                    // sheet_number is read for every source. DrNo stays empty except for purchase
                    // receive, which also nests its date one level deeper under "date".
                    var SheetNo = data["values"]["sheet_number"].ToString();
                    var DrNo = "";

                    switch (selectedSource)
                    {
                        case 0:
                            DateCreated = data["values"]["created_at"].ToString();
                            Transaction.Add(new PurchaseOrderModel
                            {
                                SheetNo = SheetNo,
                                DRNo = DrNo,
                                DateCreated = DateCreated
                            });
                            break;
                        case 1:
                            DrNo = data["values"]["dr_no"].ToString();
                            DateCreated = data["values"]["created_at"]["date"].ToString();
                            Transaction.Add(new PurchaseReceiptModel
                            {
                                SheetNo = SheetNo,
                                DRNo = DrNo,
                                DateCreated = DateCreated
                            });
                            break;
                        case 2:
                        case 3:
                            DateCreated = data["values"]["created_at"].ToString();
                            Transaction.Add(new StockDeliveryModel
                            {
                                SheetNo = SheetNo,
                                DRNo = DrNo,
                                DateCreated = DateCreated
                            });
                            break;

                        // An unknown source adds nothing, so an empty list is bound.
                        default:
                            break;
                    }

                    // Send waits until UpdateUI returns. From the worker, that return comes right
                    // after the BeginInvoke is posted, before the grid is rebound.
                    if (context == null)
                    {
                        UpdateUI(Transaction);
                    }
                    else context.Send(UpdateUI, Transaction);

                    return true;
                }
                else return false;
            }
            catch (Exception)
            {
                throw;
            }

        }

        /// <summary>
        /// Clearing Columns drops the designer columns, including dgvcRowNumber and dgvcImportWiD,
        /// so the grid then shows columns generated from the bound data. Calls from another thread
        /// bind a DataTable through setDatasource. Calls on the UI thread bind the list object
        /// itself, and only for sources 0 to 2.
        /// </summary>
        private void UpdateUI(object data)
        {
            if (dgvImport.InvokeRequired)
            {
                this.BeginInvoke(new System.Action(() =>
                {
                    dgvImport.Columns.Clear();
                    dgvImport.DataSource = null;
                    dgvImport.AutoGenerateColumns = true;

                    setDatasource(data as List<IModel>);
                }));

                return;
            }
            else
            {
                dgvImport.Columns.Clear();
                dgvImport.DataSource = null;
                dgvImport.AutoGenerateColumns = true;
                switch (selectedSrc)
                {
                    case 0:
                        dgvImport.DataSource = data;
                        break;
                    case 1:
                        dgvImport.DataSource = data;
                        break;
                    case 2:
                        dgvImport.DataSource = data;
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Every handled source converts the same way. An index outside 0 to 3 leaves DataSource at
        /// the null set by UpdateUI.
        /// </summary>
        private void setDatasource(List<IModel> data)
        {
            switch (selectedSrc)
            {
                case 0:
                    dgvImport.DataSource = data.ToDataTable();
                    break;
                case 1:
                    dgvImport.DataSource = data.ToDataTable();
                    break;
                case 2:
                case 3:
                    dgvImport.DataSource = data.ToDataTable();
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Turns TransactionProducts into labels. Convert.ToInt32 rounds the decimal quantity to
        /// the nearest integer with ties to even, so 2.5 gives 2 and 3.5 gives 4. It throws
        /// OverflowException outside the int range. A product already in BarcodeLabelList only
        /// gains count; for example, an existing 5 plus a new 3 gives 8.
        /// </summary>
        private void GetTransactionProducts()
        {
            foreach (var item in TransactionProducts)
            {
                var pQty = Convert.ToInt32(item.Value);
                var id = item.Key.ProductId;

                Add(GetSelectedProductInfo(id));

                // Create the barcode label and save to list
                var barlblValue = new BarcodeLabelVM();
                barlblValue.UpdateLabelText(id);
                barlblValue.PrintCount = pQty;

                //already existing on the list, just update the print count
                if (BarcodeLabelList.Any(x => x.LabelTextVM.Product.ProductId == barlblValue.LabelTextVM.Product.ProductId))
                {
                    // Merging here keeps at most one entry per product id among this form's
                    // additions, which SingleOrDefault relies on, since it throws on two matches.
                    var existingLblVal =
                        BarcodeLabelList.SingleOrDefault(x =>
                            x.LabelTextVM.Product.ProductId.Equals(barlblValue.LabelTextVM.Product.ProductId));

                    existingLblVal.PrintCount += barlblValue.PrintCount;
                }
                else
                {
                    BarcodeLabelList.Add(barlblValue);
                }
            }
        }
        /// <summary>
        ///     Selecting import products
        /// </summary>
        private void SelectImportItem()
        {
            /* Get The List of products from SelectedSource */

            /* WebApi */
            if (UserSettings.UseWebApi)
            {
                // Uses the products of the last successful web search; the selected grid row plays
                // no part.
                GetTransactionProducts();
                Close();
            }
            else
            {
                /* The local database */
                if (dgvImport.SelectedRows.Count <= 0)
                    return;

                var transaction = "";

                // The wid comes from the hidden column filled by the local query. A failed parse
                // leaves id at 0.
                long.TryParse(dgvImport.SelectedRows[0].Cells["dgvcImportWiD"].Value.ToString(), out var id);

                if (cbImportSource.SelectedIndex == 0)
                    transaction = "`purchasehead` AS H, `purchasedetail` AS D";
                else if (cbImportSource.SelectedIndex == 1)
                    transaction = "`purchasereceivehead` AS H, `purchasereceivedetail` AS D";
                else if (cbImportSource.SelectedIndex == 2)
                    transaction = "`stockdeliveryhead` AS H, `stockdeliverydetail` AS D";

                // Joins head to detail lines by headid. Each line's label count is quantity times
                // bigquantity, for example 2 × 12 = 24. No date window applies here, unlike the
                // search.
                var dataTable = MySQLHelper.GetDataTable(
                    $@"SELECT D.`productid`, D.`quantity` * D.`bigquantity` AS 'tquantity'
                                     FROM {transaction}
                                     WHERE H.`wid` = D.`headid` AND H.`wid` = {id} AND H.`status` = 1 AND H.`show` = 1
                                     ORDER BY D.`wid`");

                for (var i = 0; i < dataTable.Rows.Count; i++)
                {
                    var pQty = Convert.ToInt32(dataTable.Rows[i]["tquantity"]);
                    long.TryParse(dataTable.Rows[i]["productid"].ToString(), out var productid);

                    // Create the barcode label and save to list
                    var barlblValue = new BarcodeLabelVM();
                    barlblValue.UpdateLabelText(productid);
                    barlblValue.PrintCount = pQty;

                    //already existing on the list, just update the print count
                    if (BarcodeLabelList.Any(x => x.LabelTextVM.Product.ProductId == barlblValue.LabelTextVM.Product.ProductId))
                    {
                        var existingLblVal =
                            BarcodeLabelList.SingleOrDefault(x =>
                                x.LabelTextVM.Product.ProductId.Equals(barlblValue.LabelTextVM.Product.ProductId));

                        existingLblVal.PrintCount += barlblValue.PrintCount;
                    }
                    else
                    {
                        BarcodeLabelList.Add(barlblValue);
                    }
                }
                // Closes after every detail line is merged, including when the query returns no
                // rows.
                Close();
            }

        }

        /// <summary>
        /// Each source shows two of the four data columns and hides the other two. Any other index
        /// leaves visibility as it was.
        /// </summary>
        private void dgvImportColumnHandler(int importSource)
        {
            if (importSource == 0)
            {
                dgvcInvoiceNo.Visible = true;
                dgvcOrderDate.Visible = true;
                dgvcDrNo.Visible = false;
                dgvcDateCreated.Visible = false;
            }
            else if (importSource == 1)
            {
                dgvcDrNo.Visible = true;
                dgvcDateCreated.Visible = true;
                dgvcInvoiceNo.Visible = false;
                dgvcOrderDate.Visible = false;
            }
            else if (importSource == 2)
            {
                dgvcInvoiceNo.Visible = true;
                dgvcDateCreated.Visible = true;
                dgvcOrderDate.Visible = false;
                dgvcDrNo.Visible = false;
            }
        }
        // -------------------------------------------------------------------------------------
        //     EVENTS
        // -------------------------------------------------------------------------------------

        private void dgvImport_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            // RowIndex -1 is the header row, so double-clicking a header does not import.
            if (e.RowIndex == -1)
                return;

            SelectImportItem();
        }

        /// <summary>
        /// Enter imports and F3 closes. Neither returns early, so arrow handling below is still
        /// reached.
        /// </summary>
        private void dgvImport_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
                SelectImportItem();
            else if (e.KeyCode == Keys.F3)
                Close();

            if (dgvImport.Focused)
                return;

            // Moves one row up or down, stopping at the first and last rows. Setting CurrentCell
            // on the row-number cell shifts the full-row selection.
            if (e.KeyCode == Keys.Up && dgvImport.CurrentRow.Index > 0)
                dgvImport.CurrentCell = dgvImport.Rows[dgvImport.CurrentRow.Index - 1].Cells["dgvcRowNumber"];
            else if (e.KeyCode == Keys.Down && dgvImport.CurrentRow.Index < dgvImport.Rows.Count - 1)
                dgvImport.CurrentCell = dgvImport.Rows[dgvImport.CurrentRow.Index + 1].Cells["dgvcRowNumber"];
        }

        private void cbImportSource_SelectedIndexChanged(object sender, EventArgs e)
        {
            txtImportSearch.Focus();
            // Copied into a field so the worker thread reads the source without touching the
            // combo. Changing the source does not rerun the search.
            selectedSrc = cbImportSource.SelectedIndex;
        }

        private void txtImportSearch_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == (char)Keys.Enter)
            {
                // Enter restarts the timer, so a search runs 400 ms later. In web API mode this is
                // the only trigger, since TextChanged returns early.
                keyDownTimer.Stop();
                keyDownTimer.Start();
            }
        }

        private void txtImportSearch_TextChanged(object sender, EventArgs e)
        {
            // Kept for RequestTransactionInfo, which runs off the UI thread.
            searchtxt = txtImportSearch.Text;

            if (UserSettings.UseWebApi)
            {
                return;
            }
            else
            {
                // Each keystroke pushes the search back by the 400 ms interval. Five characters
                // typed 100 ms apart cause one search, 400 ms after the last.
                keyDownTimer.Stop();
                keyDownTimer.Start();
            }
        }

        private void KeyDownTimer_Tick(object sender, EventArgs e)
        {
            // Stopped first so each restart yields a single tick.
            keyDownTimer.Stop();

            // Blank or whitespace-only text clears the grid and starts no search.
            if (txtImportSearch.Text.Trim().Length == 0)
            {
                foreach (DataGridViewRow row in dgvImport.Rows.Cast<DataGridViewRow>().ToList())
                    dgvImport.Rows.Remove(row);

                return;
            }

            // When a search is still running the tick is dropped and not rescheduled. Text typed
            // meanwhile is searched only after the next keystroke or Enter.
            if (!backgroundWorker1.IsBusy)
            {
                picLoading.Visible = true;

                if (UserSettings.UseWebApi)
                {
                    // The web search starts only when ApiSyncSettings.NetIsAvailable is true.
                    // Otherwise the user is told and the spinner is hidden at once.
                    if (ApiSyncSettings.NetIsAvailable)
                    {
                        backgroundWorker1.RunWorkerAsync();
                    }
                    else
                    {
                        MessageBox.Show("Transaction search is disabled, Because no internet in available.");
                        picLoading.Visible = false;
                    }
                }
                else
                {
                    backgroundWorker1.RunWorkerAsync();
                }
            }
        }

        // -------------------------------------------------------------------------------------
        //     BACKGROUNG WORKER
        // -------------------------------------------------------------------------------------

        private void BackgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
        {
            e.Result = false;

            if (UserSettings.UseWebApi)
            {
                // Blocks the worker until the request and UpdateUI's Send return. The completion
                // handler that hides the spinner therefore runs after the data arrives.
                RequestTransactionInfo(selectedSrc).Wait();
            }
            else
            {
                // showImportDataGrid reads and writes controls, so it is posted to the UI thread.
                // The MySQL query therefore runs on the UI thread, not on the worker.
                this.BeginInvoke(new Action(showImportDataGrid));
            }
        }

        private void BackgroundWorker1_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // Runs after success and failure alike, since nothing checks the result or error.
            picLoading.Visible = false;
        }

        #region Designer

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ComboBox cbImportSource;
        private System.Windows.Forms.Label lblImportSearch;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.DataGridView dgvImport;
        private System.Windows.Forms.DataGridViewTextBoxColumn dgvcRowNumber;
        private System.Windows.Forms.DataGridViewTextBoxColumn dgvcInvoiceNo;
        private System.Windows.Forms.DataGridViewTextBoxColumn dgvcDrNo;
        private System.Windows.Forms.DataGridViewTextBoxColumn dgvcOrderDate;
        private System.Windows.Forms.DataGridViewTextBoxColumn dgvcDateCreated;
        private System.Windows.Forms.DataGridViewTextBoxColumn dgvcImportWiD;
        private System.Windows.Forms.TextBox txtImportSearch;
        private System.Windows.Forms.Label lblImportSource;
        private System.Windows.Forms.PictureBox picLoading;
        private System.ComponentModel.BackgroundWorker backgroundWorker1;
        private System.Windows.Forms.Timer keyDownTimer;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. The grid columns' DataPropertyName values must match the aliases built
        /// in showImportDataGrid. keyDownTimer's 400 ms interval is the search delay. btnCancel's
        /// DialogResult closes the form when it is shown with ShowDialog.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle headerCellStyle = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ImportForm));
            this.cbImportSource = new System.Windows.Forms.ComboBox();
            this.lblImportSearch = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.dgvImport = new System.Windows.Forms.DataGridView();
            this.dgvcRowNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvcInvoiceNo = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvcDrNo = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvcOrderDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvcDateCreated = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvcImportWiD = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.txtImportSearch = new System.Windows.Forms.TextBox();
            this.lblImportSource = new System.Windows.Forms.Label();
            this.picLoading = new System.Windows.Forms.PictureBox();
            this.backgroundWorker1 = new System.ComponentModel.BackgroundWorker();
            this.keyDownTimer = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.dgvImport)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picLoading)).BeginInit();
            this.SuspendLayout();
            // 
            // cbImportSource
            // 
            this.cbImportSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbImportSource.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cbImportSource.FormattingEnabled = true;
            this.cbImportSource.Location = new System.Drawing.Point(173, 12);
            this.cbImportSource.Margin = new System.Windows.Forms.Padding(4);
            this.cbImportSource.Name = "cbImportSource";
            this.cbImportSource.Size = new System.Drawing.Size(354, 33);
            this.cbImportSource.TabIndex = 110;
            this.cbImportSource.SelectedIndexChanged += new System.EventHandler(this.cbImportSource_SelectedIndexChanged);
            // 
            // lblImportSearch
            // 
            this.lblImportSearch.AutoSize = true;
            this.lblImportSearch.BackColor = System.Drawing.Color.Transparent;
            this.lblImportSearch.Font = new System.Drawing.Font("Microsoft Sans Serif", 11.25F);
            this.lblImportSearch.ForeColor = System.Drawing.Color.White;
            this.lblImportSearch.Location = new System.Drawing.Point(16, 62);
            this.lblImportSearch.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblImportSearch.Name = "lblImportSearch";
            this.lblImportSearch.Size = new System.Drawing.Size(75, 24);
            this.lblImportSearch.TabIndex = 109;
            this.lblImportSearch.Text = "Search:";
            this.lblImportSearch.Visible = false;
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnCancel.Location = new System.Drawing.Point(451, 337);
            this.btnCancel.Margin = new System.Windows.Forms.Padding(4);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(127, 47);
            this.btnCancel.TabIndex = 107;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // dgvImport
            // 
            this.dgvImport.AllowUserToAddRows = false;
            this.dgvImport.AllowUserToDeleteRows = false;
            this.dgvImport.AllowUserToResizeColumns = false;
            this.dgvImport.AllowUserToResizeRows = false;
            this.dgvImport.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dgvImport.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvImport.BackgroundColor = System.Drawing.Color.Gainsboro;
            this.dgvImport.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.dgvImport.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single;
            headerCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            headerCellStyle.BackColor = System.Drawing.SystemColors.Control;
            headerCellStyle.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            headerCellStyle.ForeColor = System.Drawing.SystemColors.WindowText;
            headerCellStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            headerCellStyle.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            headerCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvImport.ColumnHeadersDefaultCellStyle = headerCellStyle;
            this.dgvImport.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvImport.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dgvcRowNumber,
            this.dgvcInvoiceNo,
            this.dgvcDrNo,
            this.dgvcOrderDate,
            this.dgvcDateCreated,
            this.dgvcImportWiD});
            this.dgvImport.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.dgvImport.GridColor = System.Drawing.Color.WhiteSmoke;
            this.dgvImport.Location = new System.Drawing.Point(16, 101);
            this.dgvImport.Margin = new System.Windows.Forms.Padding(4);
            this.dgvImport.MultiSelect = false;
            this.dgvImport.Name = "dgvImport";
            this.dgvImport.ReadOnly = true;
            this.dgvImport.RowHeadersVisible = false;
            this.dgvImport.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            this.dgvImport.RowTemplate.Height = 23;
            this.dgvImport.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvImport.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvImport.Size = new System.Drawing.Size(560, 226);
            this.dgvImport.TabIndex = 106;
            this.dgvImport.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvImport_CellDoubleClick);
            this.dgvImport.KeyDown += new System.Windows.Forms.KeyEventHandler(this.dgvImport_KeyDown);
            // 
            // dgvcRowNumber
            // 
            this.dgvcRowNumber.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.dgvcRowNumber.DataPropertyName = "Row Number";
            this.dgvcRowNumber.FillWeight = 27.41117F;
            this.dgvcRowNumber.HeaderText = "No.";
            this.dgvcRowNumber.Name = "dgvcRowNumber";
            this.dgvcRowNumber.ReadOnly = true;
            this.dgvcRowNumber.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvcRowNumber.Width = 30;
            // 
            // dgvcInvoiceNo
            // 
            this.dgvcInvoiceNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dgvcInvoiceNo.DataPropertyName = "InvoiceNo";
            this.dgvcInvoiceNo.FillWeight = 55.13383F;
            this.dgvcInvoiceNo.HeaderText = "Invoice No.";
            this.dgvcInvoiceNo.Name = "dgvcInvoiceNo";
            this.dgvcInvoiceNo.ReadOnly = true;
            this.dgvcInvoiceNo.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            // 
            // dgvcDrNo
            // 
            this.dgvcDrNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dgvcDrNo.DataPropertyName = "DrNo.";
            this.dgvcDrNo.FillWeight = 55.13383F;
            this.dgvcDrNo.HeaderText = "Dr No.";
            this.dgvcDrNo.Name = "dgvcDrNo";
            this.dgvcDrNo.ReadOnly = true;
            this.dgvcDrNo.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            // 
            // dgvcOrderDate
            // 
            this.dgvcOrderDate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dgvcOrderDate.DataPropertyName = "OrderDate";
            this.dgvcOrderDate.FillWeight = 66.16059F;
            this.dgvcOrderDate.HeaderText = "Order Date";
            this.dgvcOrderDate.Name = "dgvcOrderDate";
            this.dgvcOrderDate.ReadOnly = true;
            this.dgvcOrderDate.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            // 
            // dgvcDateCreated
            // 
            this.dgvcDateCreated.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dgvcDateCreated.DataPropertyName = "DateCreated";
            this.dgvcDateCreated.FillWeight = 66.16059F;
            this.dgvcDateCreated.HeaderText = "Date Created";
            this.dgvcDateCreated.Name = "dgvcDateCreated";
            this.dgvcDateCreated.ReadOnly = true;
            this.dgvcDateCreated.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // dgvcImportWiD
            // 
            this.dgvcImportWiD.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.dgvcImportWiD.DataPropertyName = "ImportWid";
            this.dgvcImportWiD.FillWeight = 1F;
            this.dgvcImportWiD.HeaderText = "hidden_ImportWid";
            this.dgvcImportWiD.Name = "dgvcImportWiD";
            this.dgvcImportWiD.ReadOnly = true;
            this.dgvcImportWiD.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvcImportWiD.Visible = false;
            this.dgvcImportWiD.Width = 5;
            // 
            // txtImportSearch
            // 
            this.txtImportSearch.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtImportSearch.Location = new System.Drawing.Point(173, 57);
            this.txtImportSearch.Margin = new System.Windows.Forms.Padding(4);
            this.txtImportSearch.Name = "txtImportSearch";
            this.txtImportSearch.Size = new System.Drawing.Size(354, 30);
            this.txtImportSearch.TabIndex = 105;
            this.txtImportSearch.TextChanged += new System.EventHandler(this.txtImportSearch_TextChanged);
            this.txtImportSearch.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtImportSearch_KeyPress);
            // 
            // lblImportSource
            // 
            this.lblImportSource.AutoSize = true;
            this.lblImportSource.BackColor = System.Drawing.Color.Transparent;
            this.lblImportSource.Font = new System.Drawing.Font("Microsoft Sans Serif", 11.25F);
            this.lblImportSource.ForeColor = System.Drawing.Color.White;
            this.lblImportSource.Location = new System.Drawing.Point(16, 17);
            this.lblImportSource.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblImportSource.Name = "lblImportSource";
            this.lblImportSource.Size = new System.Drawing.Size(133, 24);
            this.lblImportSource.TabIndex = 108;
            this.lblImportSource.Text = "Import Source:";
            // 
            // picLoading
            // 
            this.picLoading.BackColor = System.Drawing.Color.Transparent;
            this.picLoading.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.picLoading.Image = ((System.Drawing.Image)(resources.GetObject("picLoading.Image")));
            this.picLoading.Location = new System.Drawing.Point(535, 53);
            this.picLoading.Margin = new System.Windows.Forms.Padding(4);
            this.picLoading.Name = "picLoading";
            this.picLoading.Size = new System.Drawing.Size(39, 36);
            this.picLoading.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.picLoading.TabIndex = 111;
            this.picLoading.TabStop = false;
            this.picLoading.Visible = false;
            // 
            // backgroundWorker1
            // 
            this.backgroundWorker1.WorkerReportsProgress = true;
            this.backgroundWorker1.DoWork += new System.ComponentModel.DoWorkEventHandler(this.BackgroundWorker1_DoWork);
            this.backgroundWorker1.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.BackgroundWorker1_RunWorkerCompleted);
            // 
            // keyDownTimer
            // 
            this.keyDownTimer.Interval = 400;
            this.keyDownTimer.Tick += new System.EventHandler(this.KeyDownTimer_Tick);
            // 
            // ImportForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.ClientSize = new System.Drawing.Size(592, 396);
            this.Controls.Add(this.picLoading);
            this.Controls.Add(this.cbImportSource);
            this.Controls.Add(this.lblImportSearch);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.dgvImport);
            this.Controls.Add(this.txtImportSearch);
            this.Controls.Add(this.lblImportSource);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Margin = new System.Windows.Forms.Padding(4);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ImportForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Import";
            ((System.ComponentModel.ISupportInitialize)(this.dgvImport)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picLoading)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
