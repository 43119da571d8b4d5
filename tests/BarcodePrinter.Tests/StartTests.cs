/*
 * Starts the main window in database mode and checks the branches, status and empty list it shows.
 * It then breaks one thing at a time (the database password, a format file, the branch) and checks
 * that RunCheckers fails with the matching message. It also checks how Settings.xml stores the
 * password and how a format pack loads. Setting is shared with the other test classes, for
 * changing one setting before a test acts.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using BarcodePrinter.Helpers;
using BarcodePrinter.Models;
using BarcodePrinter.Views;
using Xunit;

namespace BarcodePrinter.Tests
{
    /// <summary>The start in database mode: settings, checks, main window.</summary>
    public class StartTests : Ui
    {
        private static readonly string SettingsFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.xml");

        /// <summary>Changes one element of Settings.xml and loads the settings again.</summary>
        internal static void Setting(string name, string value)
        {
            // Single throws if the element is missing or repeated, so a misspelt setting name
            // fails the test. The new UserSettings makes later code read the new value.
            XDocument document = XDocument.Load(SettingsFile);
            document.Descendants(name).Single().Value = value;
            document.Save(SettingsFile);
            UserSettings.Instance = new UserSettings();
        }

        [Fact]
        public void Start_ShowsTheDatabaseBranchesWithTheSettingsBranchAndAnEmptyList()
        {
            var main = OpenMain();

            var branches = Field<ComboBox>(main, "cbBranchList");
            Assert.Equal(new[] { "10-MAIN", "11-NORTH", "12-SOUTH" }, branches.Items.Cast<Branch>().Select(b => b.DisplayName));
            // The selected branch comes from the settings file, and the status bar shows its id
            // with the database's branch name.
            Assert.Equal(10, ((Branch)branches.SelectedItem).BranchId);
            Assert.Equal("10 - Main Store", Field<CustomStatusStrip>(main, "_statusStrip").Items["branchIdStatusLabel"].Text);
            Assert.Empty(Field<ListView>(main, "PendingProductsListView").Items);
            main.Dispose();
        }

        [Fact]
        public void Start_WithAWrongDatabasePassword_StopsWithTheDatabaseMessage()
        {
            // The password is stored encrypted, so the wrong value is encrypted before it is
            // written.
            Setting("Password", EncryptionHelper.Encrypt("wrong"));

            var seen = Dialogs(() => Assert.False(new MainForm().RunCheckers()));

            Assert.Equal(new[] { "Barcode Software will now exit. Please check your database configuration." }, seen);
        }

        [Fact]
        public void Start_WithTheFormatFileMissing_StopsWithTheFormatMessage()
        {
            // The file is deleted after Ui's constructor has copied the formats, so only this test
            // lacks it.
            File.Delete(Path.Combine(Formats, "Default30x20.json"));

            var seen = Dialogs(() => Assert.False(new MainForm().RunCheckers()));

            Assert.Equal(new[] { "Barcode Format file selected is either missing or corrupted. Application is now closing." }, seen);
        }

        [Fact]
        public void Start_WithAnotherBranchThanTheDatabases_StopsWithTheBranchMessage()
        {
            Setting("BranchID", "11");

            var seen = Dialogs(() => Assert.False(new MainForm().RunCheckers()));

            Assert.Equal(new[] { "BranchId in settings and in config does not match!" }, seen);
        }

        [Fact]
        public void Settings_KeepThePasswordEncryptedAndReadItBack()
        {
            string stored = XDocument.Load(SettingsFile).Descendants("Password").Single().Value;

            // The file holds an encrypted form, while the loaded settings return the plain
            // password.
            Assert.NotEqual("barcode", stored);
            Assert.Equal("barcode", UserSettings.Instance.Password);
            Assert.True(UserSettings.Instance.GetIsFromFile());
        }

        [Fact]
        public void Formats_LoadAtTheirScaleWithEveryLabelTypeOnce()
        {
            BarcodeFormatPack pack = new BarcodeFormatPack("Default30x25").PopulateLabels();

            Assert.Equal(1, pack.Scale);
            Assert.Equal(new[] { 0, 1, 2, 3, 4, 5 }, pack.BaseBarcodeLabelModelList.Select(m => (int)m.LabelType).OrderBy(t => t));
            Assert.IsType<BarcodeModel>(pack.BaseBarcodeLabelModelList.Single(m => m.LabelType == Enums.LabelEnum.Barcode));
            Assert.Equal(100, pack.PanelModel.Height);
            // An unknown format name yields null instead of throwing.
            Assert.Null(new BarcodeFormatPack("NoSuchFormat").PopulateLabels());
        }
    }
}
