/*
 * Holds process-wide settings for the web API sync as static members. Static construction supplies
 * defaults, and LoadSyncSettings replaces most of them from SyncSetting.json in the executable's
 * folder. When UserSettings.UseWebApi is set, LoadSyncSettings also pings PingHost to set
 * NetIsAvailable. initializeWebServiceTask depends on that flag: it blocks while it sets up the
 * web service, a user token and the configured branch, and reports whether the branch was found.
 * LoadSyncSettings must therefore run first, or NetIsAvailable is still its default false and
 * initialization stops at once.
 */
using BarcodePrinter.Helpers;
using System.Net.NetworkInformation;
using System;
using BarcodePrinter.Models;
using Newtonsoft.Json;
using System.Windows.Forms;
using System.Reflection;
using System.Threading.Tasks;

using System.Threading;


namespace BarcodePrinter
{
    public static class ApiSyncSettings
    {
        /// <summary>
        /// Runs at the end of the static constructor, so its values win over the ones set there:
        /// SyncBranch_ID ends at 1, and MaxItemsPerBatch and ItemsPerPage end at 10. It also
        /// creates the CancellationTokenSource whose token bounds the wait in
        /// initializeWebServiceTask.
        /// </summary>
        private static void initialize()
        {
            //custom settings that is not changed even after sync
            LocationID = 0;
            v1_api_oauth_token = "oauth/token";
            v1_api_address = "api/v1/";
            PingHost = "";
            WebApiHost = "";


            SyncBranch_ID = 1;
            user_agent = "";
            SyncSettings_path = "";
            DefaultUserId = 1;
            MaxItemsPerBatch = 10;
            apiTokenSrc = new CancellationTokenSource();
            ItemsPerPage = 10;
        }

        public static void CheckInternetAvailability()
        {
            try
            {
                System.Net.NetworkInformation.Ping pinger = new System.Net.NetworkInformation.Ping();
                pinger.PingCompleted += pingCompleted;

                byte[] buffer = new byte[32];
                int timeout = 5000;
                System.Net.NetworkInformation.PingOptions options = new System.Net.NetworkInformation.PingOptions();

                // Send blocks for up to the 5000 ms timeout, and only a Success reply counts as
                // reachable. Any exception, such as a host that cannot be resolved, falls to the
                // catch and leaves the flag false.
                NetIsAvailable = pinger.Send(PingHost, timeout, buffer, options).Status == System.Net.NetworkInformation.IPStatus.Success;
                Console.WriteLine("Network is availabel? : " + NetIsAvailable.ToString());
            }
            catch (Exception)
            {
                NetIsAvailable = false;
            }
        }

        private static void pingCompleted(object sender, System.Net.NetworkInformation.PingCompletedEventArgs e)
        {
            NetIsAvailable = e.Reply.Status == System.Net.NetworkInformation.IPStatus.Success;
            Console.WriteLine("Network is availabel? : " + NetIsAvailable.ToString());
        }

        public static long SyncBranch_ID;
        public static string user_agent;
        public static string SyncSettings_path;
        public static long DefaultUserId;
        public static string ApplicationVersion;
        public static int MaxItemsPerBatch;
        public static CancellationTokenSource apiTokenSrc;
        public static int ItemsPerPage;

        public static string BranchCode { get; set; }
        public static string WebApiHost { get; set; } = "";
        public static bool NetIsAvailable { get; set; } 


        //Custom
        public static string v1_api_oauth_token = "oauth/token";
        public static string v1_api_address = "api/v1/";
        public static long LocationID = 0;
        public static string PingHost = "";

        static ApiSyncSettings()
        {
            SyncBranch_ID = 0;
            user_agent = "";
            SyncSettings_path = "";
            DefaultUserId = 1;
            ApplicationVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString(4);
            MaxItemsPerBatch = 0;
            ItemsPerPage = 0;

            initialize();
        }

        public static void LoadSyncSettings()
        {
            // The path is fixed, so the JSON file must sit next to the executable;
            // JsonHelper.GetSyncSetting does the reading.
            SyncSettings_path = Application.StartupPath + @"\SyncSetting.json";
            Models.SyncSetting syncSetting = new Models.SyncSetting();

            syncSetting = JsonHelper.GetSyncSetting<Models.SyncSetting>(SyncSettings_path);

            WebApiHost = syncSetting.Host;
            LocationID = syncSetting.LocationId;           
            SyncBranch_ID = syncSetting.BranchId;
            PingHost = syncSetting.PingHost;
            ItemsPerPage = syncSetting.ItemsPerPage;

            user_agent = "WelrinexZebraBarcodeV." + ApplicationVersion + " (0) (" + syncSetting.BranchId + ") (0)";
            LocationID = syncSetting.LocationId;
            MaxItemsPerBatch = syncSetting.MaxItemsPerBatch;
            // The ping runs only in web API mode; otherwise NetIsAvailable keeps its default
            // false.
            if (UserSettings.UseWebApi)
            {
                CheckInternetAvailability();
            }
        }

       
        /// <summary>
        /// Returns true only when the network flag is set and the branch lookup returns a branch. A
        /// null branch shows a message and returns false.
        /// </summary>
        public static bool initializeWebServiceTask()
        {
            bool init_success = false;

            try
            {
                if (NetIsAvailable == false)
                {
                    MessageBox.Show("Network/Internet connection is unavailable.");
                    return false;
                }
                //Initialize Web Service connection
                Task.Run(async () =>
                    {
                        BarcodePrinter.WebService.POS_WebService.Initialize();

                        //user token

                        Repositories.UserTokenRepository tokenRepo = new Repositories.UserTokenRepository();

                        // The stored token is reused while it has an authorization value and
                        // expire_in has not passed; otherwise a new token is requested.
                        if (!String.IsNullOrEmpty(tokenRepo.authorization) && DateTime.Now <= tokenRepo.expire_in)
                        {
                            BarcodePrinter.WebService.POS_WebService.usertoken = tokenRepo;
                        }
                        else
                        {
                            BarcodePrinter.WebService.POS_WebService.usertoken = await tokenRepo.GetUserToken();
                        }

                        //branch
                        BarcodePrinter.Repositories.BranchRepository branchRepo = new Repositories.BranchRepository();
                        Branch branch = await branchRepo.GetBranchById(ApiSyncSettings.SyncBranch_ID.ToString());
                        if (branch == null)
                        {
                            MessageBox.Show("Invalid Client Credentials. Please contact your software provider.");
                        }
                        else
                        {
                            init_success = true;
                        }
                        return;
                    }).Wait(ApiSyncSettings.apiTokenSrc.Token);
                return init_success;
            }
            catch (Exception)
            {
                // Rethrows unchanged, so the caller sees the AggregateException or cancellation as
                // it was raised.
                throw;
            }
        }
    }
}
