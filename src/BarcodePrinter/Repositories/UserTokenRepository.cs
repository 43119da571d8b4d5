/*
 * Keeps an API access token for one user and persists it in the sync settings JSON file.
 * Construction loads the client id and secret from that file, resets the token fields, then
 * restores any stored token, refresh token and expiry. GetUserToken then decides whether to reuse,
 * refresh or request a token. Each successful request or refresh writes the result back through
 * Save, so the next instance starts from it. Methods return the repository itself on success and
 * null on failure, since exceptions are caught.
 */
using Barcode_Printer.Enums;
using BarcodePrinter.Helpers;
using BarcodePrinter.JsonEntities;
using BarcodePrinter.WebService;
using System;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace BarcodePrinter.Repositories
{
    public class UserTokenRepository
    {
        public string client_id { get; private set; }
        public string client_secret { get; private set; }
        public string username { get; private set; }
        public string password { get; private set; }

        public string authorization { get; set; }
        public string refresh_token { get; set; }

        /// <summary>
        /// init puts these into username and password, and only the four-argument constructor
        /// replaces them; the token requests in this class send only the client id and secret.
        /// </summary>
        private const string _defaultUserName = "superadmin";
        private const string _defaultPassword = "YOUR_DEFAULT_PASSWORD";

        /// <summary>
        /// DateTime.MinValue means no token is held; GetUserToken treats that as a call for new
        /// authorization.
        /// </summary>
        private DateTime _expire_in;
        public DateTime expire_in
        {
            get { return _expire_in; }
            set { _expire_in = value; }
        }

        private long _user_id;
        public long user_id 
        { 
            get { return _user_id; }
            set { _user_id = value; }
        }

        /// <summary>
        /// Cancellation token for every token request, assigned at the end of each constructor.
        /// </summary>
        CancellationToken Ctx;

        Models.SyncSetting currentSetting;

        /// <summary>
        /// Must run first in each constructor: it loads currentSetting, which SetUserToken and Save
        /// use, and resets every token field.
        /// </summary>
        void init()
        {
            currentSetting = JsonHelper.GetSyncSetting<Models.SyncSetting>(ApiSyncSettings.SyncSettings_path);

            _user_id = 0;
            client_id = currentSetting.ClientID;
            client_secret = currentSetting.CliTerSec;
            expire_in = DateTime.MinValue;
            authorization = "";
            username = _defaultUserName;
            password = _defaultPassword;
            refresh_token = "";
        }

        /// <summary>
        /// The supplied user id and credentials override the defaults before the stored token is
        /// restored.
        /// </summary>
        public UserTokenRepository(long userwid, string username, string password, CancellationToken ctx)
        {
            init();
            user_id = userwid;
            this.username = username;
            this.password = password;
            SetUserToken();
            Ctx = ctx;
        }

        /// <summary>
        /// Uses ApiSyncSettings.DefaultUserId, and the shared apiTokenSrc token for cancellation.
        /// </summary>
        public UserTokenRepository()
        {
            init();
            user_id = ApiSyncSettings.DefaultUserId;
            SetUserToken();
            Ctx = ApiSyncSettings.apiTokenSrc.Token;
        }

        /// <summary>
        /// Restores token, refresh token and expiry only when an access token is stored; otherwise
        /// the values reset by init stay, including the MinValue expiry.
        /// </summary>
        void SetUserToken()
        {
            try
            {
                if (!string.IsNullOrEmpty(currentSetting.CliAccTkn))
                {
                    authorization = currentSetting.CliAccTkn;
                    refresh_token = currentSetting.CliRefTkn;
                    expire_in = currentSetting.CliValDte;
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Worked cases: a MinValue expiry triggers a new request. An expiry earlier than
        /// DateTime.Now triggers a refresh, and if that returns null, a new request follows. A
        /// later expiry returns this unchanged. The comparison uses local time.
        /// </summary>
        public async Task<UserTokenRepository> GetUserToken()
        {
            try
            {
                if (!DateTime.Equals(expire_in, DateTime.MinValue))
                {
                    if (DateTime.Now > expire_in)
                    {
                        return await RefreshUserToken() ?? await RequestUserAuthorization();
                    }
                    else
                    {
                        // When the token is still active.
                        return this;
                    }
                }
                else
                {
                    return await RequestUserAuthorization();
                }
            }
            catch (Exception) { }

            return null;
        }

        /// <summary>
        /// Posts a client_credentials grant with the client id and secret. A null reply returns
        /// null without a message; a reply without a token shows a message box and returns null.
        /// </summary>
        public async Task<UserTokenRepository> RequestUserAuthorization()
        {
            try
            {
                // Request a new one.
                var tokenPayload = new
                {
                    grant_type = GrantType.client_credentials.ToString(),
                    client_id = client_id,
                    client_secret = client_secret
                };

                UserAccessTokenJson userAccessTokenJson = await POS_WebService.PostAsync<UserAccessTokenJson>("", tokenPayload, GrantType.client_credentials, Ctx);

                if (userAccessTokenJson == null) return null;

                int expiresIn = 0;
                DateTime newExpirationDate = new DateTime();

                if (userAccessTokenJson.token == null)
                {
                    // No server response or invalid client_id and client secret.
                    MessageBox.Show("Request Auth: No server response or invalid client credentials.");
                    return null;
                }

                // TryParse leaves expiresIn at 0 when the string is missing or not an integer, and
                // DataConverter.DateParser then derives the expiry from 0.
                int.TryParse(userAccessTokenJson.expiresIn, out expiresIn);
                newExpirationDate = DataConverter.DateParser(expiresIn);

                //Assign a new token
                refresh_token = userAccessTokenJson.refresh_token;
                expire_in = newExpirationDate;
                authorization = userAccessTokenJson.token;

                // Save runs after all three fields are updated, so the file is written with the
                // new token, refresh token and expiry together.
                Save();

                return this;
            }
            catch (Exception) { }

            return null;
        }

        /// <summary>
        /// Sends the same grant as RequestUserAuthorization. Here the message box appears for a
        /// null reply, and a reply without a token is still stored, leaving authorization null.
        /// </summary>
        public async Task<UserTokenRepository> RequestDefaultAuthorization()
        {
            try
            {
                var tokenPayload = new
                {
                    grant_type = GrantType.client_credentials.ToString(),
                    client_id = client_id,
                    client_secret = client_secret
                };

                UserAccessTokenJson userAccessTokenJson = await POS_WebService.PostAsync<UserAccessTokenJson>("", tokenPayload, GrantType.client_credentials, Ctx);

                if (userAccessTokenJson == null)
                {
                    MessageBox.Show("Request Auth: No server response or invalid client credentials.");
                    return null;
                }

                int expiresIn = 0;
                DateTime newExpirationDate = new DateTime();

                int.TryParse(userAccessTokenJson.expiresIn, out expiresIn);
                newExpirationDate = DataConverter.DateParser(expiresIn);

                //Assign a new token
                refresh_token = userAccessTokenJson.refresh_token;
                expire_in = newExpirationDate;
                authorization = userAccessTokenJson.token;

                Save();

                return this;
            }
            catch (Exception) { }

            return null;
        }

        /// <summary>
        /// Posts the stored refresh token with the client id and secret under the
        /// client_credentials grant type; on success, the reply's refresh token replaces the stored
        /// one.
        /// </summary>
        public async Task<UserTokenRepository> RefreshUserToken()
        {
            try
            {
                var tokenPayload = new RefreshToken
                {
                    GrantType = GrantType.client_credentials.ToString(),
                    ClientID = client_id,
                    ClientSecret = client_secret,
                    Refreshtoken = refresh_token
                };                

                UserAccessTokenJson userAccessTokenJson = await POS_WebService.PostAsync<UserAccessTokenJson>("", tokenPayload, GrantType.client_credentials, Ctx);

                // A response without a token is no refresh either, so the caller falls back to a
                // new request.
                if (userAccessTokenJson == null || userAccessTokenJson.token == null)
                {
                    //No server response or invalid client_id and client secret.
                    MessageBox.Show("Refresh token: No server response or invalid client credentials.");
                    return null;
                }

                int expiresIn = 0;
                DateTime newExpirationDate = new DateTime();

                int.TryParse(userAccessTokenJson.expiresIn, out expiresIn);
                newExpirationDate = DataConverter.DateParser(expiresIn);
                refresh_token = userAccessTokenJson.refresh_token;

                //Assign a new token
                expire_in = newExpirationDate;
                authorization = userAccessTokenJson.token;

                Save();//Save user access token

                return this;
            }
            catch (Exception) { }

            return null;
        }

        /// <summary>
        /// Copies authorization, refresh token and expiry into the settings loaded by init, then
        /// rewrites the whole file at SyncSettings_path, keeping the other settings as they were
        /// read.
        /// </summary>
        void Save()
        {
            currentSetting.CliAccTkn = authorization;
            currentSetting.CliRefTkn = refresh_token;
            currentSetting.CliValDte = _expire_in;
            JsonHelper.WriteJsonFile(currentSetting, ApiSyncSettings.SyncSettings_path);
        }
    }
}
