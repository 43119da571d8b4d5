/*
 * Runs the program in web-service mode. StartWeb switches the settings, reloads the sync settings
 * and runs the web-service start on another thread, while this thread keeps pumping messages so
 * that Dialogs can answer what the start shows. Token tests read SyncSetting.json to see what the
 * start stored. Search, branch and repricing tests work against the service's products and
 * branches. The import tests drive ImportForm in both modes and compare the pending list rows.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using BarcodePrinter.Enums;
using BarcodePrinter.Models;
using BarcodePrinter.Repositories;
using BarcodePrinter.Views;
using Newtonsoft.Json.Linq;
using Xunit;

namespace BarcodePrinter.Tests
{
    /// <summary>Web-service mode against the POS service stand-in, and Import in both modes.</summary>
    public class WebAndImportTests : Ui
    {
        /// <summary>
        /// SyncSetting.json is read from the startup path, where Ui's constructor restores it
        /// before each test.
        /// </summary>
        private static readonly string SyncFile = Path.Combine(Application.StartupPath, "SyncSetting.json");

        /// <summary>Runs work on a thread of its own while this one goes on handling windows.</summary>
        private static T Aside<T>(Func<T> work)
        {
            // The result and any exception leave the thread through captured locals. The error is
            // rethrown wrapped, so the test fails on this thread.
            T result = default(T);
            Exception error = null;
            var thread = new Thread(() => { try { result = work(); } catch (Exception ex) { error = ex; } });
            thread.Start();
            // Settle pumps window messages while waiting, so Dialogs' timer can find and answer
            // any window the work opens.
            while (thread.IsAlive)
                Settle(50);
            if (error != null)
                throw new Exception("Failed aside", error);
            return result;
        }

        private static void Sync(Action<JObject> change)
        {
            // The file is parsed, changed and written back, so a test can edit the sync settings
            // before StartWeb reads them.
            JObject sync = JObject.Parse(File.ReadAllText(SyncFile));
            change(sync);
            File.WriteAllText(SyncFile, sync.ToString());
        }

        /// <summary>Web mode as Program.Main starts it; returns whether the start went through.</summary>
        private static bool StartWeb(out System.Collections.Generic.List<string> seen)
        {
            // Each start is a new process for the program: its one HttpClient starts out unused.
            typeof(WebService.POS_HttpClient).GetField("httpClient").SetValue(null, new System.Net.Http.HttpClient());
            // The settings reload and LoadSyncSettings come before the start, which reads both.
            StartTests.Setting("UseWebApi", "1");
            ApiSyncSettings.LoadSyncSettings();
            Assert.True(ApiSyncSettings.NetIsAvailable);
            bool started = false;
            // started is set inside the Dialogs action, so it holds the start's result once every
            // dialog has been answered.
            seen = Dialogs(() => started = Aside(ApiSyncSettings.initializeWebServiceTask));
            return started;
        }

        [Fact]
        public void Token_ANewTokenIsSentWithTheBearerSchemeAndSavedBare()
        {
            Assert.True(StartWeb(out var seen));

            Assert.Empty(seen);
            JObject sync = JObject.Parse(File.ReadAllText(SyncFile));
            // The saved token is 32 lowercase hex digits with no scheme prefix, and its expiry
            // lies more than fifty minutes ahead.
            Assert.Matches("^[0-9a-f]{32}$", (string)sync["CliAccTkn"]);
            Assert.True((DateTime)sync["CliValDte"] > DateTime.Now.AddMinutes(50));
        }

        [Fact]
        public void Token_AStoredTokenStillValidIsKept()
        {
            Assert.True(StartWeb(out _));
            string token = (string)JObject.Parse(File.ReadAllText(SyncFile))["CliAccTkn"];

            // A second start, with the saved token still valid, must reuse it, so the token in the
            // file is unchanged.
            Assert.True(StartWeb(out var seen));

            Assert.Empty(seen);
            Assert.Equal(token, (string)JObject.Parse(File.ReadAllText(SyncFile))["CliAccTkn"]);
        }

        [Fact]
        public void Token_AnExpiredStoredTokenIsRenewed()
        {
            // The stored expiry is an hour in the past, so the start must obtain a new token.
            Sync(s => { s["CliAccTkn"] = "0123456789abcdef0123456789abcdef"; s["CliRefTkn"] = "old"; s["CliValDte"] = DateTime.Now.AddHours(-1); });

            Assert.True(StartWeb(out var seen));

            Assert.Empty(seen);
            Assert.NotEqual("0123456789abcdef0123456789abcdef", (string)JObject.Parse(File.ReadAllText(SyncFile))["CliAccTkn"]);
        }

        [Fact]
        public void Start_WithAWrongClientSecret_StopsWithTheCredentialsMessage()
        {
            // A wrong secret makes the start fail and shows a single credentials message.
            Sync(s => s["CliTerSec"] = "wrong");

            Assert.False(StartWeb(out var seen));

            Assert.Equal(new[] { "Invalid Client Credentials. Please contact your software provider." }, seen);
        }

        [Theory]
        [InlineData(InitialSearchBy.All, "juice", "Orange Juice 500ml")]
        [InlineData(InitialSearchBy.Barcode, "4800012345670", "Fresh Milk 1L")]
        [InlineData(InitialSearchBy.StockNo, "ST-1004", "Dish Soap 250ml")]
        [InlineData(InitialSearchBy.ProductName, "chips", "Potato Chips 60g")]
        [InlineData(InitialSearchBy.Description, "lemon", "Dish Soap 250ml")]
        [InlineData(InitialSearchBy.ChineseName, "巧克力", "Chocolate Bar")]
        public void Search_FindsTheServicesProductsByEachField(InitialSearchBy searchBy, string text, string product)
        {
            Assert.True(StartWeb(out _));

            // SearchProducts is waited on through Result on the other thread, so this thread stays
            // free to pump messages.
            var found = Aside(() => ProductsController.SearchProducts(text, searchBy).Result);

            // Each search field finds exactly one product, compared by its Product column.
            Assert.Equal(new[] { product }, found.Rows.Cast<System.Data.DataRow>().Select(r => (string)r["Product"]));
        }

        [Fact]
        public void Search_OnTheSameRepositoryFindsAProductAgain()
        {
            Assert.True(StartWeb(out _));
            var repo = new ProductsRepository();

            // Searching twice with one repository checks that the second call still finds the
            // product.
            for (int i = 0; i < 2; i++)
                Assert.Equal("Fresh Milk 1L", Aside(() => repo.GetProducts("milk", InitialSearchBy.ProductName).Result).Single().ProductName);
        }

        [Fact]
        public void WebStart_WhenTheBranchesCannotBeHadAgain_OffersTheOnesReadAtStart()
        {
            Assert.True(StartWeb(out _));
            // Replacing the authorization after the start makes the later branch request fail, so
            // the offered branches are the ones read at start.
            WebService.POS_WebService.usertoken.authorization = "revoked";

            var main = OpenMain();

            Assert.Equal(new[] { 10, 11, 12 }, Field<ComboBox>(main, "cbBranchList").Items.Cast<Branch>().Select(b => b.BranchId));
            main.Dispose();
        }

        [Fact]
        public void WebStart_ShowsTheServicesBranchesAndRepricesAPickedProductForAnotherBranch()
        {
            Assert.True(StartWeb(out _));
            var main = OpenMain();
            var status = Field<CustomStatusStrip>(main, "_statusStrip").Items["internetStatusLabel"];
            // Waits up to eight seconds, 80 × 100 ms, for the status label to report Connected
            // before checking it.
            for (int i = 0; i < 80 && !status.Text.EndsWith("Connected"); i++)
                Settle(100);

            var branches = Field<ComboBox>(main, "cbBranchList");
            Assert.Equal(new[] { "Main Store - 10", "North Branch - 11", "South Branch - 12" }, branches.Items.Cast<Branch>().Select(b => b.DisplayName));
            Assert.Equal("Internet Connectivity : Connected", status.Text);
            Assert.False(main.ProductInfoControl.btnEncodeProduct.Enabled);

            LabelTests.SearchAndPick(main, "juice", "Orange Juice 500ml");
            Assert.Equal("P45.50", LabelTests.Text(main.BarcodeLabelVM, "ProductPrice"));
            LabelTests.Add(main, 1);
            // Choosing branch 11 and reselecting the listed item reprices it, from 45.50 at branch
            // 10 to 47.00.
            branches.SelectedItem = branches.Items.Cast<Branch>().Single(b => b.BranchId == 11);
            Field<ListView>(main, "PendingProductsListView").Items[0].Selected = true;
            Settle(100);

            Assert.Equal("P47.00", LabelTests.Text(main.BarcodeLabelVM, "ProductPrice"));
            main.Dispose();
        }

        [Fact]
        public void WebStart_WithBranchSelectionDisabled_OffersOnlyTheSyncBranch()
        {
            // With branch selection locked, only the branch from the sync settings is offered.
            StartTests.Setting("LockBranchSelection", "1");
            Assert.True(StartWeb(out _));

            var main = OpenMain();

            Assert.Equal(new[] { 10 }, Field<ComboBox>(main, "cbBranchList").Items.Cast<Branch>().Select(b => b.BranchId));
            main.Dispose();
        }

        /// <summary>
        /// Imports through the Import menu: chooses the source, types the number, waits for the
        /// search, and presses Enter on the list.
        /// </summary>
        private static void Import(MainForm main, int source, string number, bool enter)
        {
            // Only ImportForm is answered here, and any other window is left for Dialogs to close.
            Dialogs(() => Field<ToolStripMenuItem>(main, "toolStripMenuItemImport").PerformClick(), form =>
            {
                if (!(form is ImportForm))
                    return;
                Field<ComboBox>(form, "cbImportSource").SelectedIndex = source;
                var search = Field<TextBox>(form, "txtImportSearch");
                search.Text = number;
                if (enter)
                    Invoke(search, "OnKeyPress", new KeyPressEventArgs((char)Keys.Enter));
                var grid = Field<DataGridView>(form, "dgvImport");
                // Waits up to five seconds for results. With none found, Return is still sent on
                // the empty grid.
                for (int i = 0; i < 50 && grid.Rows.Count == 0; i++)
                    Settle(100);
                if (grid.Rows.Count > 0)
                    grid.Rows[0].Selected = true;
                Invoke(grid, "OnKeyDown", new KeyEventArgs(Keys.Return));
            });
        }

        [Fact]
        public void Import_InDatabaseMode_AddsTheOrdersLinesAndAddsToAListedOnesCount()
        {
            var main = OpenMain();
            LabelTests.SearchAndPick(main, "juice", "Orange Juice 500ml");
            LabelTests.Add(main, 1);

            // An unknown order number adds nothing, so the one juice label stays.
            Import(main, 0, "99999", false);
            Assert.Equal(new[] { new[] { "Orange Juice 500ml", "1" } }, LabelTests.Rows(main));

            Import(main, 0, "20260001", false);
            // The order's juice lines add to the listed juice's count, 1 + 2 = 3, and chips come
            // in as a new row.
            Assert.Equal(new[] { new[] { "Orange Juice 500ml", "3" }, new[] { "Potato Chips 60g", "3" } }, LabelTests.Rows(main));
            main.Dispose();
        }

        [Fact]
        public void Import_InWebMode_AddsTheSheetsProductsWithTheirQuantities()
        {
            Assert.True(StartWeb(out _));
            var main = OpenMain();

            Import(main, 0, "PO-9999", true);
            // An unknown sheet number adds no rows.
            Assert.Empty(LabelTests.Rows(main));

            Import(main, 0, "PO-1001", true);
            Assert.Equal(new[] { new[] { "Orange Juice 500ml", "3" }, new[] { "Potato Chips 60g", "3" } }, LabelTests.Rows(main));
            main.Dispose();
        }
    }
}
