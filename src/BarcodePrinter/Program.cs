/*
 * Starts the application and keeps it to one running instance. It loads user and sync settings,
 * and in web API mode it stops unless the network is up and web service initialization succeeds.
 * It then runs the updater behind a loading dialog and opens the main form only if its checks
 * pass.
 */
using ApplicationUpdater;
using BarcodePrinter.Helpers;
using BarcodePrinter.Views;
using System;
using System.Windows.Forms;
using System.Threading;
using System.ComponentModel;
using BarcodePrinter.WebService;
using BarcodePrinter.Repositories;

namespace BarcodePrinter
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            // The mutex name joins product name and version, so only copies of the same version
            // block each other. The using block keeps the mutex held until Application.Run
            // returns.
            using (Mutex mtx = new Mutex(false, Application.ProductName + Application.ProductVersion))
            {
                //Create application singleton
                if (!mtx.WaitOne(1000, false))
                {
                    MessageBox.Show(Application.ProductName + " is already open.");
                    return;
                }

                // User settings load first because LoadSyncSettings and the check below both read
                // UserSettings.UseWebApi.
                UserSettings.Instance.GetIsFromFile(); //fetch last used settings.
                ApiSyncSettings.LoadSyncSettings();

                if (UserSettings.UseWebApi)
                {
                    if (ApiSyncSettings.NetIsAvailable == false)
                    {
                        MessageBox.Show("Unable to validate credentials. Internet is unavailable.");
                        return;
                    }

                    if(!ApiSyncSettings.initializeWebServiceTask())
                    {
                        return;
                    }
                }

                //Update and verify client key
                frmLoad load = new frmLoad("Please wait while Barcode Software is checking system updates.", "Loading Screen");
                // The update runs on the dialog's background worker with ForceUpdate set and a
                // fixed database version, then pauses for one second.
                load.BackgroundWorker.DoWork += (object sender1, DoWorkEventArgs e1) =>
                {
                    using (AppUpdater update = new AppUpdater())
                    {
                        update.Url = UserSettings.UpdaterURL;
                        update.ClientId = UserSettings.UpdaterClientID; //Client GUID
                        update.ClientSecret = UserSettings.UpdaterClientSecret; //Client Secret
                        update.ForceUpdate = true;
                        update.DbVersion = new Version("2.9");
                        update.Start();
                        System.Threading.Thread.Sleep(1000);
                    }
                };
                load.ShowDialog();

                //Run application
                MainForm mainForm = new MainForm();
                // A false result ends the application before the font is installed or the form is
                // shown.
                if (!mainForm.RunCheckers())
                {
                    return;
                }
                InstallFont.Install();
                Application.Run(mainForm);
            }
        }
    }
}
