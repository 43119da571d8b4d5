/*
 * Main window of a barcode label printing tool: the user picks a branch, fills in a product label
 * through ProductInfoControl, collects labels in a pending list, then previews or prints them as a
 * batch. BarcodeLabelList and PendingProductsListView are kept in step by hand, matched through
 * each label's LabelTextVM.Data, which is stored in the row's Tag. Assigning the BarcodeLabelVM
 * property pushes that label into ProductInfoControl and BarcodeLayoutControl and redraws the
 * preview, and DefaultDisplay resets it to a new blank label after each action. In web API mode a
 * polling task and a network event keep the status strip current and disable the left panel when
 * offline. Closing either asks for confirmation or, after settings or designer changes, starts a
 * new copy of the program.
 */
namespace BarcodePrinter.Views
{
    using global::BarcodePrinter.Helpers;
    using global::BarcodePrinter.Models;
    using global::BarcodePrinter.Repositories;
    using global::BarcodePrinter.ViewModels;
    using global::BarcodePrinter.WebService;
    using global::BarcodePrinter.Views.Forms;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing;
    using System.Linq;
    using System.Net.NetworkInformation;
    using System.Threading;
    using System.Threading.Tasks;
    using System.Windows.Forms;

    public class MainForm : Form, INotifyPropertyChanged
    {
        /// <summary>
        /// Set by the F1 and F2 handlers in MainForm_KeyDown; when true, MainForm_FormClosing
        /// relaunches the executable and kills this process instead of asking to close.
        /// </summary>
        private bool restartFlag;
        // One hidden topmost owner for every confirmation prompt, disposed with the form.
        private readonly Form promptOwner = new Form { TopMost = true };
        /// <summary>
        /// Pending labels, parallel to the rows of PendingProductsListView. The list is replaced in
        /// MainForm_Load and in the overwrite path of btnAdd_Click, and each new instance needs
        /// BarcodeLabelList_ListChanged attached again or the print buttons stop tracking it.
        /// </summary>
        private BindingList<BarcodeLabelVM> BarcodeLabelList = new BindingList<BarcodeLabelVM>();
        private BarcodeLabelVM barcodeLabelVM;
        public BarcodeLayoutControl BarcodeLayoutControl;
        public ProductInfoControl ProductInfoControl;
        private BindingList<Branch> BranchList;
        private IContainer components;
        private Label label1;
        private Button btnClear;
        private Button btnDelete;
        private Button btnPrint;
        private Button btnPrintPreview;
        #region Network Status
        private CustomStatusStrip _statusStrip;
        /// <summary>
        /// Holds the polling task started by the constructor; it stays null when UseWebApi is off.
        /// </summary>
        public Task NetworkTask { get; private set; }
        #endregion
        private Label lblBarcodePreview;
        private Label lblBranch;
        private ComboBox cbBranchList;

        /// <summary>
        /// Delegate type used only by InvalidateProductControl to pass ThreadProc to
        /// Control.Invoke.
        /// </summary>
        private delegate void InvalidateProductInfoControl();
        private Label lblTotalPrintCount;
        private Label lblTotalPrintCountDisplay;
        private Label lblVacantDisplay;
        private Label lblVacant;
        private ToolStripMenuItem toolStripMenuItemSettings;
        private MenuStrip menuStrip1;
        private ToolStripMenuItem toolStripMenuItemImport;
        private Panel panel1;
        private ListView PendingProductsListView;
        private ColumnHeader productNameColumn;
        private ColumnHeader printCountColumn;
        private Panel pnlPreviewBody;
        private Panel pnlPreviewHeader;
        private NumericUpDown scaleNumUpDown;
        private Panel PanelLeft;
        private StatusStrip statusStrip1;

        /// <summary>
        /// InitializeComponent has to run first, because the polling task and the network handler
        /// write to _statusStrip.
        /// </summary>
        public MainForm()
        {
            InitializeComponent();
            if (UserSettings.UseWebApi)
            {
                NetworkTask = CheckConnectionStatusTask();
                NetworkChange.NetworkAvailabilityChanged += NetworkStatusChanged;
            }
        }

        #region Network Status
        public async Task CheckConnectionStatusTask()
        {
            // Creates the shared cancellation source in ApiSyncSettings when none exists yet; this
            // loop itself never reads the token.
            if (ApiSyncSettings.apiTokenSrc == null)
                ApiSyncSettings.apiTokenSrc = new CancellationTokenSource();

            // Polls every 3 seconds until the connection is reported up, then stops. Errors inside
            // a pass are swallowed so the loop keeps going. Both callers start it on the UI thread,
            // where each pass resumes to set the status label.
            do
            {
                try
                {
                    // The delay comes before the check, so the first status update appears about
                    // three seconds after the task starts.
                    await Task.Delay(3000);
                    ApiSyncSettings.CheckInternetAvailability();
                    Console.WriteLine("Checking internet state.");
                    // The label is looked up by key; if the strip has no such item the indexer
                    // gives null, and the resulting exception is swallowed by the empty catch.
                    _statusStrip.Items["internetStatusLabel"].Text = "Internet Connectivity : " + (ApiSyncSettings.NetIsAvailable ? "Connected" : "Not Connected");
                }
                catch (Exception)
                {
                }
            } while (!ApiSyncSettings.NetIsAvailable);
        }

        /// <summary>
        /// Raised by NetworkChange on a worker thread, and handed on to the UI thread, where the
        /// status label is set and the polling task resumes.
        /// </summary>
        private async void NetworkStatusChanged(object sender, NetworkAvailabilityEventArgs e)
        {
            // BeginInvoke queues this same handler on the UI thread and returns at once, so the
            // worker thread raising NetworkChange is never blocked.
            if (this.InvokeRequired)
            {
                this.BeginInvoke(new Action(() => NetworkStatusChanged(sender, e)));
                return;
            }
            if (e.IsAvailable && UserSettings.UseWebApi)
            {
                // A source that has already been cancelled is swapped for a new one, while a live
                // source is kept as is.
                ApiSyncSettings.apiTokenSrc = ApiSyncSettings.apiTokenSrc.IsCancellationRequested ? new CancellationTokenSource() : ApiSyncSettings.apiTokenSrc;
                // Awaits the polling loop, so the panel check and label update below run only once
                // the connection is reported up.
                await CheckConnectionStatusTask();
            }
            InvalidateProductControl();
            _statusStrip.Items["internetStatusLabel"].Text = "Internet Connectivity : " + (ApiSyncSettings.NetIsAvailable ? "Connected" : "Not Connected");
        }

        /// <summary>
        /// Runs ThreadProc on the UI thread, using a blocking Invoke when called from another
        /// thread and a direct call otherwise.
        /// </summary>
        private void InvalidateProductControl()
        {
            if (this.InvokeRequired)
            {
                InvalidateProductInfoControl invalidate = delegate ()
                {
                    ThreadProc();
                };
                this.Invoke(invalidate);
            }
            else
            {
                ThreadProc();
            }
        }

        /// <summary>
        /// Does anything only in web API mode: it re-checks connectivity, enables PanelLeft when
        /// online, and otherwise disables it and shows a message. In database mode the panel is
        /// left untouched.
        /// </summary>
        private void ThreadProc()
        {
            if (UserSettings.UseWebApi)
            {
                ApiSyncSettings.CheckInternetAvailability();
                if (ApiSyncSettings.NetIsAvailable)
                {
                    this.PanelLeft.Enabled = true;
                    return;
                }

                this.PanelLeft.Enabled = false;
                MessageBox.Show("Internet is unavailable!.");
            }
        }
        #endregion

        /// <summary>
        /// The label currently loaded in the editor and preview; assigning it fans the object out
        /// to both child controls.
        /// </summary>
        public BarcodeLabelVM BarcodeLabelVM
        {
            get
            {
                return this.barcodeLabelVM;
            }
            set
            {
                // Skips reassigning the same instance, which avoids rebinding and redrawing.
                // Assigning null stores the null but pushes nothing to the controls.
                if (barcodeLabelVM == value) return;

                this.barcodeLabelVM = value;
                if (BarcodeLabelVM != null)
                {
                    // The label takes the branch selected in the combo box; this can be null when
                    // no branch matched in MainForm_Load.
                    BarcodeLabelVM.LabelTextVM.Branch = (Branch)cbBranchList.SelectedItem;

                    ProductInfoControl.BarcodeLabelVM = barcodeLabelVM;
                    ProductInfoControl.BindObjects();
                    ProductInfoControl.ProductWid = barcodeLabelVM.LabelTextVM.Product.ProductId;
                    BarcodeLayoutControl.BarcodeLabelVM = barcodeLabelVM;
                    BarcodeLayoutControl.LoadBarcodeLayout();
                    // RefreshPreview reads the barcodeLabelVM field, so it has to run after the
                    // field is assigned above.
                    RefreshPreview();
                    OnPropertyChanged(() => BarcodeLabelVM);
                }
            }
        }

        /// <summary>
        /// Handles three cases. Invalid input just resets the editor. With no row selected, the
        /// label is added, and AddToListView handles duplicates. With a row selected, the row is
        /// either overwritten after a prompt or updated in place.
        /// </summary>
        public void btnAdd_Click(object sender, EventArgs e)
        {
            if (!BarcodeLabelVM.Validate())
            {
                DefaultDisplay();
                return;
            }

            if (PendingProductsListView.SelectedItems.Count == 0)
                AddToListView(BarcodeLabelVM);
            else if (BarcodeLabelVM.LabelTextVM.IsPackageSelected != ProductInfoControl.PrevHasPackage && BarcodeLabelList.Any(x => x.LabelTextVM.Data == BarcodeLabelVM.LabelTextVM.Data))
            {
                DialogResult result = MessageBox.Show("Barcode already existed. Do you want to overwrite it?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                if (result == DialogResult.Yes)
                {
                    // A new BindingList replaces the old one, so the ListChanged handler attached
                    // in MainForm_Load is attached to it again.
                    BarcodeLabelList = new BindingList<BarcodeLabelVM>(BarcodeLabelList.Where(x => !x.LabelTextVM.Product.ProductId.Equals(BarcodeLabelVM.LabelTextVM.Product.ProductId)).ToList());
                    BarcodeLabelList.ListChanged += BarcodeLabelList_ListChanged;

                    // Rows are removed twice, once matched by Tag (Data) and once matched by
                    // ImageKey, which AddToListView sets to the ProductId string, so a row left
                    // over from the old Data is also removed.
                    ListViewItem itemToDelete1 = PendingProductsListView.Items.Cast<ListViewItem>().FirstOrDefault(l => l.Tag.ToString() == BarcodeLabelVM.LabelTextVM.Data);
                    PendingProductsListView.Items.Remove(itemToDelete1);

                    ListViewItem itemToDelete2 = PendingProductsListView.Items.Cast<ListViewItem>().FirstOrDefault(l => l.ImageKey == BarcodeLabelVM.LabelTextVM.Product.ProductId.ToString());
                    PendingProductsListView.Items.Remove(itemToDelete2);

                    AddToListView(BarcodeLabelVM);
                }
            }
            else
            {
                // The edited label is the list's own instance (picked in
                // PendingProductsListView_SelectedIndexChanged), so only the row text needs
                // updating. SubItems[0] is the name column and SubItems[1] the count column.
                ListViewItem currItem = PendingProductsListView.SelectedItems[0];
                currItem.Tag = BarcodeLabelVM.LabelTextVM.Data;
                currItem.SubItems[0].Text = barcodeLabelVM.LabelTextVM.ProductName;
                currItem.SubItems[1].Text = barcodeLabelVM.PrintCount.ToString();
            }

            DefaultDisplay();
        }

        /// <summary>
        /// A Data value that is not yet present adds both a list entry and a row. A duplicate
        /// either sums counts (import), replaces silently (editor in "Save" mode), or replaces
        /// after a Yes prompt. A replacement removes both copies and calls itself again, and that
        /// second call then takes the add branch.
        /// </summary>
        private void AddToListView(BarcodeLabelVM bcVM, bool fromImport = false)
        {
            if (!BarcodeLabelList.Any(x => x.LabelTextVM.Data == bcVM.LabelTextVM.Data))
            {
                BarcodeLabelList.Add(bcVM);
                // The second constructor argument is the row's ImageKey, later used by
                // btnAdd_Click to find rows by ProductId.
                var listViewItem = new ListViewItem(new string[] { bcVM.LabelTextVM.ProductName, bcVM.PrintCount.ToString() }, bcVM.LabelTextVM.Product.ProductId.ToString())
                {
                    Tag = bcVM.LabelTextVM.Data,
                    Font = new Font("Microsoft Sans Serif", 10f)
                };
                PendingProductsListView.Items.Add(listViewItem);
            }
            else
            {
                if (fromImport)
                {
                    var itemToEdit1 = BarcodeLabelList.SingleOrDefault(x => x.LabelTextVM.Data.Equals(bcVM.LabelTextVM.Data));
                    // Import merges counts instead of asking: an existing count of 5 plus an
                    // imported 3 leaves 8 in both the label and the row text.
                    itemToEdit1.PrintCount += bcVM.PrintCount;

                    var itemToEdit2 = PendingProductsListView.Items.Cast<ListViewItem>().FirstOrDefault(l => l.Tag.ToString() == bcVM.LabelTextVM.Data);
                    itemToEdit2.SubItems[1].Text = (Convert.ToInt32(itemToEdit2.SubItems[1].Text) + (bcVM.PrintCount)).ToString();
                }
                else
                {

                    // The add button reads "Save" only while an existing row is being edited, as
                    // set in PendingProductsListView_SelectedIndexChanged, so the replacement
                    // there needs no prompt.
                    if (ProductInfoControl.btnAdd.Text == "Save")
                    {
                        var itemToDelete1 = BarcodeLabelList.SingleOrDefault(x => x.LabelTextVM.Data.Equals(bcVM.LabelTextVM.Data));
                        BarcodeLabelList.Remove(itemToDelete1);

                        var itemToDelete2 = PendingProductsListView.Items.Cast<ListViewItem>().FirstOrDefault(l => l.Tag.ToString() == bcVM.LabelTextVM.Data);
                        PendingProductsListView.Items.Remove(itemToDelete2);

                        AddToListView(bcVM);
                    }
                    else
                    {
                        DialogResult result = MessageBox.Show("Barcode already existed. Do you want to overwrite it?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                        if (result == DialogResult.Yes)
                        {
                            var itemToDelete1 = BarcodeLabelList.SingleOrDefault(x => x.LabelTextVM.Data.Equals(bcVM.LabelTextVM.Data));
                            BarcodeLabelList.Remove(itemToDelete1);

                            var itemToDelete2 = PendingProductsListView.Items.Cast<ListViewItem>().FirstOrDefault(l => l.Tag.ToString() == bcVM.LabelTextVM.Data);
                            PendingProductsListView.Items.Remove(itemToDelete2);

                            AddToListView(bcVM);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reverts unsaved edits on the current label. The package flag, other information and
        /// price come back from ProductInfoControl's Prev values, and the name and count come back
        /// from the row's text, which still shows the last saved values. Nothing happens when the
        /// list is empty or no product is loaded (ProductId 0).
        /// </summary>
        public void CancelBarcodeLabelChanges()
        {
            if (BarcodeLabelList.Count == 0)
                return;

            if (barcodeLabelVM != null && barcodeLabelVM.LabelTextVM.Product.ProductId != 0)
            {
                BarcodeLabelVM.LabelTextVM.IsPackageSelected = ProductInfoControl.PrevHasPackage;
                BarcodeLabelVM.LabelTextVM.OtherInformation = ProductInfoControl.PrevOtherInfo;
                BarcodeLabelVM.LabelTextVM.EditableProductPrice = ProductInfoControl.PrevPrice;

                ListViewItem existingItem1 = PendingProductsListView.Items.Cast<ListViewItem>().FirstOrDefault(l => l.Tag.ToString() == BarcodeLabelVM.LabelTextVM.Data);

                if (existingItem1 != null)
                    BarcodeLabelVM.LabelTextVM.ProductName = existingItem1.SubItems[0].Text;

                ListViewItem existingItem = PendingProductsListView.Items.Cast<ListViewItem>().FirstOrDefault(l => l.Tag.ToString() == BarcodeLabelVM.LabelTextVM.Data);
                if (existingItem != null)
                    BarcodeLabelVM.PrintCount = Convert.ToInt32(existingItem.SubItems[1].Text);
            }
        }

        /// <summary>
        /// Restores the edited label from its row, then returns the editor to a blank label.
        /// </summary>
        public void btnCancel_Click(object sender, EventArgs e)
        {
            CancelBarcodeLabelChanges();
            DefaultDisplay();
        }

        /// <summary>
        /// Runs the startup checks in order and stops at the first failure, which shows a message,
        /// closes the form and returns false. The MySQL connection and branch id checks apply only
        /// when the web API is not used; the settings file and barcode format file checks always
        /// apply.
        /// </summary>
        public bool RunCheckers()
        {
            if (!UserSettings.UseWebApi)
            {
                if (!MySQLHelper.CheckMySqlConnection())
                {
                    MessageBox.Show("Barcode Software will now exit. Please check your database configuration.", "Barcode Software Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    this.Close();

                    return false;
                }
            }

            //settings file
            if (!UserSettings.Instance.GetIsFromFile())
            {
                MessageBox.Show("Settings file is either missing or corrupted. Application is now closing.", "Barcode Software Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                this.Close();

                return false;
            }

            //barcode format file
            if (new BarcodeFormatPack().PopulateLabels() == null)
            {
                MessageBox.Show("Barcode Format file selected is either missing or corrupted. Application is now closing.", "Barcode Software Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                this.Close();

                return false;
            }

            if (!UserSettings.UseWebApi && UserSettings.Instance.BranchID != MySQLHelper.GetDbBranchId())
            {
                MessageBox.Show("BranchId in settings and in config does not match!");
                this.Close();

                return false;
            }

            return true;
        }

        /// <summary>
        /// Load order matters. The list and its handler are set up first, then the branches are
        /// loaded and bound. ProductInfoControl is created before ClearList, because ClearList and
        /// the BarcodeLabelVM setter both use it. The status strip starts and the scale spinner is
        /// synced last.
        /// </summary>
        private void MainForm_Load(object sender, EventArgs e)
        {
            this.BarcodeLabelList = new BindingList<BarcodeLabelVM>();
            this.BarcodeLabelList.ListChanged += new ListChangedEventHandler(this.BarcodeLabelList_ListChanged);

            if (!UserSettings.UseWebApi)
            {
                BranchList = MySQLHelper.GetBranches();
            }
            else
            {
                try
                {
                    // Run on the thread pool and waited on, so the form blocks until the branches
                    // arrive. When they cannot be had again, the ones read at start are used.
                    Task.Run(async () =>
                    {
                        var brList = await BranchesController.GetBranches() ?? BranchesController.branchList.Values.ToList();
                        // With branch selection locked, only the branch matching
                        // ApiSyncSettings.SyncBranch_ID is offered.
                        if (UserSettings.Instance.LockBranchSelection)
                        {
                            BranchList = new BindingList<Branch>(brList.Where(x =>
                            {
                                return x.BranchId == ApiSyncSettings.SyncBranch_ID;
                            }).ToList());
                        }
                        else
                        {
                            BranchList = new BindingList<Branch>(brList);
                        }
                    }).Wait();
                }
                catch (Exception)
                {
                }
            }

            // Binding can raise cbBranchList_SelectedIndexChanged. The list is still empty and the
            // label still null at that point, so that handler does not reach DefaultDisplay before
            // ProductInfoControl exists.
            cbBranchList.ValueMember = null;
            cbBranchList.DisplayMember = "DisplayName";
            cbBranchList.DataSource = BranchList;
            // The starting branch is the settings BranchID in database mode, or SyncBranch_ID in
            // web API mode.
            cbBranchList.SelectedItem = BranchList.FirstOrDefault(b => b.BranchId == (!UserSettings.UseWebApi ? UserSettings.Instance.BranchID : (int)ApiSyncSettings.SyncBranch_ID));

            ProductInfoControl = new ProductInfoControl();
            ProductInfoControl.Dock = DockStyle.Bottom;
            // The child control's own handler is attached to its own PropertyChanged event here,
            // from outside the control.
            ProductInfoControl.PropertyChanged += ProductInfoControl.ProductInfoControl_PropertyChanged;
            ProductInfoControl.btnAdd.Click += this.btnAdd_Click;
            ProductInfoControl.btnCancel.Click += this.btnCancel_Click;
            PanelLeft.Controls.Add(ProductInfoControl);

            ClearList();

            #region Network Status
            // The status strip is started with the same branch chosen for the combo box.
            _statusStrip.Start(BranchList.FirstOrDefault(
                b => b.BranchId == (!UserSettings.UseWebApi ? UserSettings.Instance.BranchID : (int)ApiSyncSettings.SyncBranch_ID)));
            #endregion

            // Suppresses mouse-wheel scrolling over the combo box, so the branch changes only by
            // explicit selection.
            this.cbBranchList.MouseWheel += new MouseEventHandler(this.mouseWheel);
            // Puts the stored scale into the 100 to 400 spinner. A different value raises
            // ValueChanged and RefreshPreview; an equal value raises no event.
            this.scaleNumUpDown.Value = Convert.ToDecimal(BarcodeLabelVM.BarcodeFormatPack.Scale * 100);
            this.RefreshPreview();
        }

        /// <summary>
        /// The cast relies on WinForms delivering wheel events as HandledMouseEventArgs; setting
        /// Handled stops the default scrolling.
        /// </summary>
        public void mouseWheel(object sender, MouseEventArgs e)
        {
            ((HandledMouseEventArgs)e).Handled = true;
        }

        /// <summary>
        /// Resets everything to an empty batch. Clearing the list raises ListChanged, which
        /// disables print, preview and clear. A new layout control is loaded before the
        /// BarcodeLabelVM setter, which calls its LoadBarcodeLayout. The shared
        /// ProductsController.Products cache is also emptied. Any exception is swallowed.
        /// </summary>
        private void ClearList()
        {
            try
            {
                BarcodeLabelList.Clear();

                pnlPreviewBody.Controls.Clear();

                BarcodeLayoutControl = new BarcodeLayoutControl();
                BarcodeLayoutControl.Load();

                BarcodeLabelVM = new BarcodeLabelVM();

                this.PendingProductsListView.Items.Clear();
                pnlPreviewBody.Controls.Add(BarcodeLayoutControl);
                UpdatePrintCountDisplay();

                ProductsController.Products?.Clear();

                ProductInfoControl.btnEncodeProduct.Enabled = !UserSettings.UseWebApi;
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Also fires when the selection is cleared, which leaves Delete disabled. Unsaved edits to
        /// the current product are reverted before the chosen row's label is loaded, and the editor
        /// is switched to "Save" mode with search and encode disabled.
        /// </summary>
        private void PendingProductsListView_SelectedIndexChanged(object sender, EventArgs e)
        {
            btnDelete.Enabled = false;

            if (PendingProductsListView.SelectedItems.Count == 0)
                return;

            if (BarcodeLabelVM.LabelTextVM.Product.ProductId != 0)
                CancelBarcodeLabelChanges();

            BarcodeLabelVM = BarcodeLabelList.FirstOrDefault(x => x.LabelTextVM.Data.Equals(PendingProductsListView.SelectedItems[0].Tag));
            btnDelete.Enabled = true;

            ProductInfoControl.btnCancel.Enabled = true;
            ProductInfoControl.btnCancel.Visible = true;
            ProductInfoControl.btnAdd.Text = "Save";
            ProductInfoControl.btnSearchProduct.Enabled = false;
            ProductInfoControl.btnEncodeProduct.Enabled = false;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Gets the property name from the lambda expression through Utilities.Name before raising
        /// PropertyChanged.
        /// </summary>
        protected void OnPropertyChanged(System.Linq.Expressions.Expression<Func<object>> property)
        {
            var propertyName = Utilities.Name(property);
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        /// <summary>
        /// Resets the editor, prints every pending label, then offers to clear the batch with No as
        /// the default button.
        /// </summary>
        private void btnPrint_Click(object sender, EventArgs e)
        {
            DefaultDisplay();
            PrintFunction.PrintBatch(BarcodeLabelList);

            DialogResult result = MessageBox.Show(promptOwner, "Clear all Barcode?", "Confirm Box", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
            if (result == DialogResult.Yes)
            {
                ClearList();
            }
        }

        /// <summary>
        /// The restart path starts a new instance and kills this process, skipping the close prompt
        /// and the rest of normal shutdown.
        /// </summary>
        private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (this.restartFlag)
            {
                Process.Start(Application.ExecutablePath);
                Process.GetCurrentProcess().Kill();
            }
            else
            {
                DialogResult result = MessageBox.Show(promptOwner, "Close application?", "Confirm Box", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
                if (result == DialogResult.No)
                {
                    e.Cancel = true;
                }
            }
        }

        private void btnClear_Click(object sender, EventArgs e)
        {
            DialogResult result = MessageBox.Show(promptOwner, "Clear all Barcode?", "Confirm Box", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
            if (result == DialogResult.Yes)
            {
                ClearList();
            }
        }

        /// <summary>
        /// Removes the selected label from both the list and the view, so the ListChanged handler
        /// re-evaluates the batch buttons.
        /// </summary>
        private void btnDelete_Click(object sender, EventArgs e)
        {
            if (PendingProductsListView.SelectedItems.Count == 0)
                return;

            var itemToDelete = BarcodeLabelList.FirstOrDefault(x => x.LabelTextVM.Data.Equals(PendingProductsListView.SelectedItems[0].Tag));
            BarcodeLabelList.Remove(itemToDelete);
            PendingProductsListView.Items.Remove(PendingProductsListView.SelectedItems[0]);

            DefaultDisplay();
            UpdatePrintCountDisplay();
        }

        private void btnPrintPreview_Click(object sender, EventArgs e)
        {
            DefaultDisplay();
            PrintFunction.PrintPreview(BarcodeLabelList);
        }

        /// <summary>
        /// Stores the new branch code in ApiSyncSettings. Each pending label is given the branch
        /// and passed through the BarcodeLabelVM setter, which redraws it. DefaultDisplay then
        /// returns the editor to a blank label.
        /// </summary>
        private void cbBranchList_SelectedIndexChanged(object sender, EventArgs e)
        {
            ApiSyncSettings.BranchCode = ((Branch)cbBranchList.SelectedItem).BranchCode;
            if(BarcodeLabelList.Count > 0)
            {
                foreach (var item in BarcodeLabelList)
                {
                    item.LabelTextVM.Branch = (Branch)cbBranchList.SelectedItem;
                    BarcodeLabelVM = item;
                }
            }

            if (BarcodeLabelVM != null)
                DefaultDisplay();
        }

        /// <summary>
        /// Print, preview and clear are enabled only while at least one label is pending.
        /// </summary>
        private void BarcodeLabelList_ListChanged(object sender, EventArgs e)
        {
            if (BarcodeLabelList.Count > 0)
            {
                btnPrint.Enabled = true;
                btnPrintPreview.Enabled = true;
                btnClear.Enabled = true;
            }
            else
            {
                btnPrint.Enabled = false;
                btnPrintPreview.Enabled = false;
                btnClear.Enabled = false;
            }
        }

        private void settingsToolStripMenuItem_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// The import dialog is modal. Each imported label is loaded into the editor and added with
        /// fromImport true, so duplicates add their counts. The dialog is disposed only after its
        /// list has been read.
        /// </summary>
        private void toolStripMenuItemImport_Click(object sender, EventArgs e)
        {
            ImportForm importForm = new ImportForm();
            importForm.ShowDialog();

            foreach (var vm in importForm.BarcodeLabelList)
            {
                BarcodeLabelVM = vm;
                AddToListView(BarcodeLabelVM, true);
            }
            importForm.Dispose();

            DefaultDisplay();
        }

        /// <summary>
        /// Clearing the selection fires PendingProductsListView_SelectedIndexChanged with no items,
        /// which disables Delete.
        /// </summary>
        private void DefaultDisplay()
        {
            BarcodeLabelVM = new BarcodeLabelVM();
            this.ProductInfoControl.ProductWid = 0;
            PendingProductsListView.SelectedItems.Clear();
            UpdatePrintCountDisplay();

            ProductInfoControl.btnEncodeProduct.Enabled = !UserSettings.UseWebApi;
        }

        /// <summary>
        /// Shows the total count and the number of empty slots left on the last row. For example,
        /// with 3 per row: a total of 1 leaves 2, a total of 7 gives (3 − 1) % 3 = 2, and a total
        /// of 6 gives 0. The outer % keeps a full row at 0 instead of 3.
        /// </summary>
        private void UpdatePrintCountDisplay()
        {
            int numPerRow = UserSettings.Instance.NumberPerRow;
            int currTotal = this.BarcodeLabelList.Sum(b => b.PrintCount);
            int vacantCount = 0;

            if (currTotal < numPerRow)
            {
                vacantCount = numPerRow - currTotal;
            }
            else
            {
                vacantCount = (numPerRow - (currTotal % numPerRow)) % numPerRow;
            }

            this.lblTotalPrintCountDisplay.Text = currTotal.ToString();
            this.lblVacantDisplay.Text = vacantCount.ToString();
        }

        /// <summary>
        /// KeyPreview is on, so these keys reach the form whatever control has focus. F1 opens
        /// settings and restarts if anything changed. F2 opens the designer and, after a
        /// confirmation when labels are pending, saves the new format and restarts.
        /// </summary>
        private void MainForm_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F1)
            {
                SettingsForm formSettings = new SettingsForm();
                formSettings.ShowDialog();
                formSettings.Dispose();

                if (formSettings.hasChanges)
                {
                    restartFlag = true;
                    this.Close();
                }
            }
            else if (e.KeyCode == Keys.F2)
            {
                DesignerForm formDesigner = new DesignerForm();

                formDesigner.ShowDialog();
                formDesigner.Dispose();
                if (formDesigner.RestartFlag)
                {
                    restartFlag = true;

                    if (this.PendingProductsListView.Items.Count > 0)
                    {
                        DialogResult result2 = MessageBox.Show(promptOwner, "There are Pending Barcodes. Proceed with restart?", "Confirm Box", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
                        if (result2 == DialogResult.No)
                        {
                            restartFlag = false;
                        }
                    }

                    if (!restartFlag)
                        return;

                    MessageBox.Show("Settings save successful! Application will now restart.");

                    // Only the "Format" setting is written before the close triggers the relaunch.
                    UserSettings.Instance.Format = formDesigner.FormatPack;
                    UserSettings.Instance.Save(new List<string> { "Format" });
                    this.Close();
                }
            }
        }

        private void scaleNumUpDown_ValueChanged(object sender, EventArgs e)
        {
            RefreshPreview();
        }

        /// <summary>
        /// The spinner value is divided with integer division, so 100 to 400 gives scale 1 to 4,
        /// and an unchanged scale returns early. The label models are scaled down before Scale
        /// changes and up after it, so the new size is not stacked on the old one. The panel is
        /// then resized and centred in the preview body, 10 pixels lower.
        /// </summary>
        private void RefreshPreview()
        {
            int updatedScale = (int)this.scaleNumUpDown.Value / 100;
            if (updatedScale == barcodeLabelVM.BarcodeFormatPack.Scale)
                return;

            this.BarcodeLayoutControl.BarcodeLabelVM
                .ScaleLabelModelListDown(barcodeLabelVM.BarcodeFormatPack.BaseBarcodeLabelModelList);

            barcodeLabelVM.BarcodeFormatPack.Scale = updatedScale;

            this.BarcodeLayoutControl.BarcodeLabelVM
                .ScaleLabelModelListUp(barcodeLabelVM.BarcodeFormatPack.BaseBarcodeLabelModelList);

            this.BarcodeLayoutControl.panel.Width = barcodeLabelVM.BarcodeFormatPack.PanelModel.Width;
            this.BarcodeLayoutControl.panel.Height = barcodeLabelVM.BarcodeFormatPack.PanelModel.Height;
            this.BarcodeLayoutControl.panel.Left = (this.pnlPreviewBody.Width / 2) - (this.BarcodeLayoutControl.panel.Width / 2);
            this.BarcodeLayoutControl.panel.Top = (this.pnlPreviewBody.Height / 2) - (this.BarcodeLayoutControl.panel.Height / 2) + 10;
            this.BarcodeLayoutControl.panel.Refresh();
        }

        /// <summary>
        /// Disposes the hidden prompt owner together with the designer components.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
                this.components.Dispose();
            if (disposing)
                promptOwner.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-built layout and event wiring. It limits the scale spinner to 100 to 400 in
        /// steps of 100, hides the Settings menu item, starts Clear and Delete disabled, and turns
        /// on KeyPreview for the F1 and F2 shortcuts.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(MainForm));
            this.PanelLeft = new Panel();
            this.scaleNumUpDown = new NumericUpDown();
            this.label1 = new Label();
            this.pnlPreviewHeader = new Panel();
            this.lblBarcodePreview = new Label();
            this.pnlPreviewBody = new Panel();
            this.cbBranchList = new ComboBox();
            this.lblBranch = new Label();
            this.menuStrip1 = new MenuStrip();
            this.toolStripMenuItemImport = new ToolStripMenuItem();
            this.toolStripMenuItemSettings = new ToolStripMenuItem();
            this.panel1 = new Panel();
            this.lblVacantDisplay = new Label();
            this.lblVacant = new Label();
            this.lblTotalPrintCountDisplay = new Label();
            this.lblTotalPrintCount = new Label();
            this.btnPrintPreview = new Button();
            this.btnClear = new Button();
            this.btnDelete = new Button();
            this.btnPrint = new Button();
            this.PendingProductsListView = new ListView();
            this.productNameColumn = new ColumnHeader();
            this.printCountColumn = new ColumnHeader();
            this._statusStrip = new CustomStatusStrip();
            this.PanelLeft.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.scaleNumUpDown)).BeginInit();
            this.pnlPreviewHeader.SuspendLayout();
            this.menuStrip1.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // PanelLeft
            // 
            this.PanelLeft.BackColor = Color.Transparent;
            this.PanelLeft.Controls.Add(this.scaleNumUpDown);
            this.PanelLeft.Controls.Add(this.label1);
            this.PanelLeft.Controls.Add(this.pnlPreviewHeader);
            this.PanelLeft.Controls.Add(this.pnlPreviewBody);
            this.PanelLeft.Controls.Add(this.cbBranchList);
            this.PanelLeft.Controls.Add(this.lblBranch);
            this.PanelLeft.Font = new Font("Arial Narrow", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.PanelLeft.Location = new Point(7, 27);
            this.PanelLeft.Name = "PanelLeft";
            this.PanelLeft.Size = new Size(305, 550);
            this.PanelLeft.TabIndex = 0;
            // 
            // scaleNumUpDown
            // 
            this.scaleNumUpDown.Increment = new decimal(new int[] {
            100,
            0,
            0,
            0});
            this.scaleNumUpDown.Location = new Point(238, 42);
            this.scaleNumUpDown.Maximum = new decimal(new int[] {
            400,
            0,
            0,
            0});
            this.scaleNumUpDown.Minimum = new decimal(new int[] {
            100,
            0,
            0,
            0});
            this.scaleNumUpDown.Name = "scaleNumUpDown";
            this.scaleNumUpDown.Size = new Size(66, 22);
            this.scaleNumUpDown.TabIndex = 7;
            this.scaleNumUpDown.Value = new decimal(new int[] {
            100,
            0,
            0,
            0});
            this.scaleNumUpDown.ValueChanged += new EventHandler(this.scaleNumUpDown_ValueChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new Font("Microsoft Sans Serif", 11.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.label1.ForeColor = Color.White;
            this.label1.Location = new Point(183, 46);
            this.label1.Name = "label1";
            this.label1.Size = new Size(49, 18);
            this.label1.TabIndex = 6;
            this.label1.Text = "Scale:";
            // 
            // pnlPreviewHeader
            // 
            this.pnlPreviewHeader.BackColor = Color.Silver;
            this.pnlPreviewHeader.BorderStyle = BorderStyle.FixedSingle;
            this.pnlPreviewHeader.Controls.Add(this.lblBarcodePreview);
            this.pnlPreviewHeader.Location = new Point(0, 66);
            this.pnlPreviewHeader.Name = "pnlPreviewHeader";
            this.pnlPreviewHeader.Size = new Size(305, 28);
            this.pnlPreviewHeader.TabIndex = 0;
            // 
            // lblBarcodePreview
            // 
            this.lblBarcodePreview.AutoSize = true;
            this.lblBarcodePreview.BackColor = Color.Transparent;
            this.lblBarcodePreview.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.lblBarcodePreview.ForeColor = Color.Black;
            this.lblBarcodePreview.Location = new Point(3, 6);
            this.lblBarcodePreview.Name = "lblBarcodePreview";
            this.lblBarcodePreview.Size = new Size(154, 16);
            this.lblBarcodePreview.TabIndex = 0;
            this.lblBarcodePreview.Text = "BARCODE PREVIEW";
            // 
            // pnlPreviewBody
            // 
            this.pnlPreviewBody.BackColor = Color.Transparent;
            this.pnlPreviewBody.BorderStyle = BorderStyle.FixedSingle;
            this.pnlPreviewBody.Location = new Point(0, 69);
            this.pnlPreviewBody.Name = "pnlPreviewBody";
            this.pnlPreviewBody.Size = new Size(305, 219);
            this.pnlPreviewBody.TabIndex = 5;
            // 
            // cbBranchList
            // 
            this.cbBranchList.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cbBranchList.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.cbBranchList.FormattingEnabled = true;
            this.cbBranchList.IntegralHeight = false;
            this.cbBranchList.Location = new Point(62, 4);
            this.cbBranchList.MaxDropDownItems = 10;
            this.cbBranchList.Name = "cbBranchList";
            this.cbBranchList.Size = new Size(243, 24);
            this.cbBranchList.TabIndex = 4;
            this.cbBranchList.SelectedIndexChanged += new EventHandler(this.cbBranchList_SelectedIndexChanged);
            // 
            // lblBranch
            // 
            this.lblBranch.AutoSize = true;
            this.lblBranch.Font = new Font("Microsoft Sans Serif", 11.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lblBranch.ForeColor = Color.White;
            this.lblBranch.Location = new Point(-2, 7);
            this.lblBranch.Name = "lblBranch";
            this.lblBranch.Size = new Size(59, 18);
            this.lblBranch.TabIndex = 3;
            this.lblBranch.Text = "Branch:";
            // 
            // menuStrip1
            // 
            this.menuStrip1.ImageScalingSize = new Size(20, 20);
            this.menuStrip1.Items.AddRange(new ToolStripItem[] {
            this.toolStripMenuItemImport,
            this.toolStripMenuItemSettings});
            this.menuStrip1.Location = new Point(0, 0);
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.Size = new Size(750, 24);
            this.menuStrip1.TabIndex = 1;
            this.menuStrip1.Text = "menuStrip1";
            // 
            // toolStripMenuItemImport
            // 
            this.toolStripMenuItemImport.Name = "toolStripMenuItemImport";
            this.toolStripMenuItemImport.Size = new Size(55, 20);
            this.toolStripMenuItemImport.Text = "Import";
            this.toolStripMenuItemImport.Click += new EventHandler(this.toolStripMenuItemImport_Click);
            // 
            // toolStripMenuItemSettings
            // 
            this.toolStripMenuItemSettings.Name = "toolStripMenuItemSettings";
            this.toolStripMenuItemSettings.Size = new Size(61, 20);
            this.toolStripMenuItemSettings.Text = "Settings";
            this.toolStripMenuItemSettings.Visible = false;
            this.toolStripMenuItemSettings.Click += new EventHandler(this.settingsToolStripMenuItem_Click);
            // 
            // panel1
            // 
            this.panel1.BackColor = Color.Transparent;
            this.panel1.Controls.Add(this.lblVacantDisplay);
            this.panel1.Controls.Add(this.lblVacant);
            this.panel1.Controls.Add(this.lblTotalPrintCountDisplay);
            this.panel1.Controls.Add(this.lblTotalPrintCount);
            this.panel1.Controls.Add(this.btnPrintPreview);
            this.panel1.Controls.Add(this.btnClear);
            this.panel1.Controls.Add(this.btnDelete);
            this.panel1.Controls.Add(this.btnPrint);
            this.panel1.Controls.Add(this.PendingProductsListView);
            this.panel1.Location = new Point(320, 27);
            this.panel1.Name = "panel1";
            this.panel1.Size = new Size(423, 550);
            this.panel1.TabIndex = 2;
            // 
            // lblVacantDisplay
            // 
            this.lblVacantDisplay.Anchor = AnchorStyles.Right;
            this.lblVacantDisplay.AutoSize = true;
            this.lblVacantDisplay.Font = new Font("Microsoft Sans Serif", 11.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lblVacantDisplay.ForeColor = Color.White;
            this.lblVacantDisplay.Location = new Point(368, 479);
            this.lblVacantDisplay.Name = "lblVacantDisplay";
            this.lblVacantDisplay.RightToLeft = RightToLeft.Yes;
            this.lblVacantDisplay.Size = new Size(16, 18);
            this.lblVacantDisplay.TabIndex = 8;
            this.lblVacantDisplay.Text = "0";
            this.lblVacantDisplay.TextAlign = ContentAlignment.TopRight;
            // 
            // lblVacant
            // 
            this.lblVacant.AutoSize = true;
            this.lblVacant.Font = new Font("Microsoft Sans Serif", 11.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lblVacant.ForeColor = Color.White;
            this.lblVacant.Location = new Point(309, 479);
            this.lblVacant.Name = "lblVacant";
            this.lblVacant.Size = new Size(57, 18);
            this.lblVacant.TabIndex = 7;
            this.lblVacant.Text = "Vacant:";
            // 
            // lblTotalPrintCountDisplay
            // 
            this.lblTotalPrintCountDisplay.Anchor = AnchorStyles.Right;
            this.lblTotalPrintCountDisplay.AutoSize = true;
            this.lblTotalPrintCountDisplay.Font = new Font("Microsoft Sans Serif", 11.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lblTotalPrintCountDisplay.ForeColor = Color.White;
            this.lblTotalPrintCountDisplay.Location = new Point(368, 455);
            this.lblTotalPrintCountDisplay.Name = "lblTotalPrintCountDisplay";
            this.lblTotalPrintCountDisplay.RightToLeft = RightToLeft.Yes;
            this.lblTotalPrintCountDisplay.Size = new Size(16, 18);
            this.lblTotalPrintCountDisplay.TabIndex = 6;
            this.lblTotalPrintCountDisplay.Text = "0";
            this.lblTotalPrintCountDisplay.TextAlign = ContentAlignment.TopRight;
            // 
            // lblTotalPrintCount
            // 
            this.lblTotalPrintCount.AutoSize = true;
            this.lblTotalPrintCount.Font = new Font("Microsoft Sans Serif", 11.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lblTotalPrintCount.ForeColor = Color.White;
            this.lblTotalPrintCount.Location = new Point(239, 455);
            this.lblTotalPrintCount.Name = "lblTotalPrintCount";
            this.lblTotalPrintCount.Size = new Size(123, 18);
            this.lblTotalPrintCount.TabIndex = 5;
            this.lblTotalPrintCount.Text = "Total Print Count:";
            // 
            // btnPrintPreview
            // 
            this.btnPrintPreview.BackColor = Color.White;
            this.btnPrintPreview.FlatStyle = FlatStyle.System;
            this.btnPrintPreview.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.btnPrintPreview.Location = new Point(227, 512);
            this.btnPrintPreview.Name = "btnPrintPreview";
            this.btnPrintPreview.Size = new Size(95, 38);
            this.btnPrintPreview.TabIndex = 4;
            this.btnPrintPreview.Text = "Print Preview";
            this.btnPrintPreview.UseVisualStyleBackColor = false;
            this.btnPrintPreview.Click += new EventHandler(this.btnPrintPreview_Click);
            // 
            // btnClear
            // 
            this.btnClear.BackColor = Color.White;
            this.btnClear.Enabled = false;
            this.btnClear.FlatStyle = FlatStyle.System;
            this.btnClear.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.btnClear.ForeColor = Color.Black;
            this.btnClear.Location = new Point(0, 512);
            this.btnClear.Name = "btnClear";
            this.btnClear.Size = new Size(95, 38);
            this.btnClear.TabIndex = 3;
            this.btnClear.Text = "Clear List";
            this.btnClear.UseVisualStyleBackColor = false;
            this.btnClear.Click += new EventHandler(this.btnClear_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.BackColor = Color.White;
            this.btnDelete.Enabled = false;
            this.btnDelete.FlatStyle = FlatStyle.System;
            this.btnDelete.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.btnDelete.Location = new Point(101, 512);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new Size(95, 38);
            this.btnDelete.TabIndex = 2;
            this.btnDelete.Text = "Delete";
            this.btnDelete.UseVisualStyleBackColor = false;
            this.btnDelete.Click += new EventHandler(this.btnDelete_Click);
            // 
            // btnPrint
            // 
            this.btnPrint.BackColor = Color.White;
            this.btnPrint.FlatStyle = FlatStyle.System;
            this.btnPrint.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.btnPrint.Location = new Point(328, 512);
            this.btnPrint.Name = "btnPrint";
            this.btnPrint.Size = new Size(95, 38);
            this.btnPrint.TabIndex = 1;
            this.btnPrint.Text = "Print";
            this.btnPrint.UseVisualStyleBackColor = false;
            this.btnPrint.Click += new EventHandler(this.btnPrint_Click);
            // 
            // PendingProductsListView
            // 
            this.PendingProductsListView.BackColor = Color.Gainsboro;
            this.PendingProductsListView.BorderStyle = BorderStyle.FixedSingle;
            this.PendingProductsListView.Columns.AddRange(new ColumnHeader[] {
            this.productNameColumn,
            this.printCountColumn});
            this.PendingProductsListView.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.PendingProductsListView.ForeColor = SystemColors.WindowText;
            this.PendingProductsListView.FullRowSelect = true;
            this.PendingProductsListView.HeaderStyle = ColumnHeaderStyle.Nonclickable;
            this.PendingProductsListView.HideSelection = false;
            this.PendingProductsListView.Location = new Point(0, 3);
            this.PendingProductsListView.MultiSelect = false;
            this.PendingProductsListView.Name = "PendingProductsListView";
            this.PendingProductsListView.Size = new Size(430, 436);
            this.PendingProductsListView.TabIndex = 0;
            this.PendingProductsListView.UseCompatibleStateImageBehavior = false;
            this.PendingProductsListView.View = View.Details;
            this.PendingProductsListView.SelectedIndexChanged += new EventHandler(this.PendingProductsListView_SelectedIndexChanged);
            // 
            // productNameColumn
            // 
            this.productNameColumn.Text = "Product Name";
            this.productNameColumn.Width = 293;
            // 
            // printCountColumn
            // 
            this.printCountColumn.Text = "Print Count";
            this.printCountColumn.TextAlign = HorizontalAlignment.Right;
            this.printCountColumn.Width = 112;
            // 
            // _statusStrip
            // 
            this._statusStrip.BackColor = SystemColors.Control;
            this._statusStrip.Font = new Font("Calibri", 9.75F, FontStyle.Bold);
            this._statusStrip.ForeColor = System.Drawing.Color.White;
            this._statusStrip.ImageScalingSize = new Size(20, 20);
            this._statusStrip.Location = new Point(0, 586);
            this._statusStrip.Name = "_statusStrip";
            this._statusStrip.RenderMode = ToolStripRenderMode.Professional;
            this._statusStrip.Size = new Size(750, 22);
            this._statusStrip.SizingGrip = false;
            this._statusStrip.TabIndex = 26;
            this._statusStrip.Text = "customStatusStrip1";
            // 
            // MainForm
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.White;
            this.BackgroundImage = ((Image)(resources.GetObject("$this.BackgroundImage")));
            this.ClientSize = new Size(750, 608);
            this.Controls.Add(this._statusStrip);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.PanelLeft);
            this.Controls.Add(this.menuStrip1);
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.MainMenuStrip = this.menuStrip1;
            this.MaximizeBox = false;
            this.Name = "MainForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Barcode Printer";
            this.FormClosing += new FormClosingEventHandler(this.MainForm_FormClosing);
            this.Load += new EventHandler(this.MainForm_Load);
            this.KeyDown += new KeyEventHandler(this.MainForm_KeyDown);
            this.PanelLeft.ResumeLayout(false);
            this.PanelLeft.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.scaleNumUpDown)).EndInit();
            this.pnlPreviewHeader.ResumeLayout(false);
            this.pnlPreviewHeader.PerformLayout();
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
