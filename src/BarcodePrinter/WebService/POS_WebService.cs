/*
 * Wraps GET, POST, PUT and PATCH calls to the POS web API over the shared POS_HttpClient.
 * Initialize must run first: it sets the client's base address and builds two absolute prefixes,
 * one for the client API and one for the OAuth token endpoint. Most methods call
 * SetDefaultHeaders(grantType), which resets the headers and points Url at one prefix; the
 * caller's relative url is then appended. Overloads without a grant type use GrantType.none.
 * Failures usually come back as null or false rather than as exceptions.
 */
using System;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Net.Http;
using System.Net.Http.Headers;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using BarcodePrinter;
using System.Threading;
using Barcode_Printer.Enums;
using BarcodePrinter.Repositories;

namespace BarcodePrinter.WebService
{
    public static class POS_WebService
    {
        /// <summary>
        /// Passed to POS_HttpClient on every header reset; its authorization value becomes the
        /// bearer token for GrantType.none calls.
        /// </summary>
        public static BarcodePrinter.Repositories.UserTokenRepository usertoken;
        public static string BaseAddress { get; set; }
        public static string APIAddress_Client { get; set; }
        public static string APIAddress_Token { get; set; }
        /// <summary>
        /// Shared across all calls and rewritten by each SetDefaultHeaders, so a request uses the
        /// prefix for the most recent grant type.
        /// </summary>
        public static string Url { get; set; }

        public static void Initialize()
        {
            POS_HttpClient.initialize();

            BaseAddress = ApiSyncSettings.WebApiHost;
            // Plain string concatenation with no separator, so any slash between host and path
            // must come from the settings values.
            APIAddress_Client = BaseAddress + ApiSyncSettings.v1_api_address;
            APIAddress_Token = BaseAddress + ApiSyncSettings.v1_api_oauth_token;

            Url = APIAddress_Client;
        }

        public async static Task<string> GetAsyncString(string url, CancellationToken Ctx)
        {
            return await GetAsyncString(url, GrantType.none, Ctx);
        }

        public async static Task<string> GetAsyncString(string url, GrantType grantType, CancellationToken ctx)
        {
            try
            {
                SetDefaultHeaders(grantType);
                // Url + url is absolute, so the client's BaseAddress plays no part in resolving
                // it.
                HttpResponseMessage response = await POS_HttpClient.httpClient.GetAsync(Url + url, ctx);
                // The body is returned whatever the status code, so error bodies reach the caller
                // as ordinary strings.
                string content = await response.Content.ReadAsStringAsync();
                return content;
            }
            catch (System.OperationCanceledException ex) { return null; }
            catch (System.Exception ex) { }

            // Reached only after an exception other than cancellation.
            return null;
        }

        public async static Task<T> GetAsyncT<T>(string url, CancellationToken ctx) where T : class
        {
            return await GetAsyncT<T>(url, GrantType.none, ctx);
        }

        public async static Task<T> GetAsyncT<T>(string url, GrantType grantType, CancellationToken ctx) where T : class
        {
            try
            {
                SetDefaultHeaders(grantType);
                HttpResponseMessage response = await POS_HttpClient.httpClient.GetAsync(Url + url, ctx);
                if (response == null)
                    return null;

                // The body must be a JSON object: an array or non-JSON body makes JObject.Parse
                // throw, and the catch then returns null.
                T result = JsonConvert.DeserializeObject<T>(JObject.Parse(response.Content.ReadAsStringAsync().Result).ToString());
                return result;
            }
            catch (System.OperationCanceledException ex) { return null; }
            catch (System.Exception ex) { }

            return null;
        }

        public async static Task<string> PostAsyncString<T>(string url, T content, CancellationToken ctx) where T : class
        {
            return await PostAsyncString<T>(url, content, GrantType.none, ctx);
        }
        public async static Task<string> PostAsyncString<T>(string url, T content, GrantType grantType, CancellationToken ctx) where T : class
        {
            try
            {
                SetDefaultHeaders(grantType);

                // The request starts first and the 200 ms delay runs while it is in flight. Each
                // call therefore takes at least 200 ms, and cancelling during the delay returns
                // null.
                Task<HttpResponseMessage> response = POS_HttpClient.httpClient.PostAsJsonAsync(Url + url, content, ctx);
                await Task.Delay(200, ctx);

                HttpResponseMessage result = await response;

                string reason = result.ReasonPhrase;

                // Only OperationCanceledException and HttpRequestException are caught here. A
                // non-JSON error body, or one without "errors", throws another exception that
                // reaches the caller.
                if (!result.IsSuccessStatusCode)
                {
                    JObject obj = JObject.Parse(await result.Content.ReadAsStringAsync());
                    string message = obj["errors"].First.Root["message"].ToString();
                    string error = obj["errors"].First.ToString();
                }

                // A non-success status throws HttpRequestException here, which the catch below
                // turns into null.
                result.EnsureSuccessStatusCode();
                if (result.IsSuccessStatusCode)
                    return await result.Content.ReadAsStringAsync();
                else
                    return null;
            }
            catch (System.OperationCanceledException ex) { return null; }
            catch (System.Net.Http.HttpRequestException ex) { }

            return null;
        }
        /// <summary>
        /// On a non-success status, the top-level "message" and "error" become an exception's
        /// message and inner exception. The general catch swallows it, so the caller sees only
        /// null. A success body must be a JSON object.
        /// </summary>
        public async static Task<T> PostAsync<T>(string url, Object content, GrantType grantType, CancellationToken ctx) where T : class
        {
            string messages = "";
            string Errors = "";
            try
            {
                SetDefaultHeaders(grantType);
                HttpResponseMessage response = await POS_HttpClient.httpClient.PostAsJsonAsync(Url + url, content, ctx);
                if (!response.IsSuccessStatusCode)
                {
                    JObject obj = JObject.Parse(await response.Content.ReadAsStringAsync());
                    messages = obj.Root["message"].ToString();
                    Errors = obj.Root["error"].ToString();


                    throw new Exception(messages, new Exception(Errors));
                }

                T result = JsonConvert.DeserializeObject<T>(JObject.Parse(await response.Content.ReadAsStringAsync()).ToString());
                return result;
            }
            catch (System.OperationCanceledException ex) { return null; }
            catch (System.Exception ex) { }

            return null;
        }

        public async static Task<HttpResponseMessage> PostAsJsonAsync(string url, Object data, CancellationToken ctx)
        {
            return await PostAsJsonAsync(url, data, GrantType.none, ctx);
        }

        /// <summary>
        /// Returns the response on a 2xx status. Otherwise it returns null, because
        /// EnsureSuccessStatusCode throws into the general catch.
        /// </summary>
        public async static Task<HttpResponseMessage> PostAsJsonAsync(string url, Object data, GrantType grantType, CancellationToken ctx)
        {
            try
            {
                SetDefaultHeaders(grantType);
                Task<HttpResponseMessage> response = POS_HttpClient.httpClient.PostAsJsonAsync(Url + url, data, ctx);
                HttpResponseMessage result = await response;
                string reason = response.Result.ReasonPhrase;

                // Unlike PostAsyncString, the 200 ms delay here starts only after the response has
                // arrived.
                await Task.Delay(200, ctx);
                if (!response.Result.IsSuccessStatusCode)
                {
                    JObject obj = JObject.Parse(await result.Content.ReadAsStringAsync());
                    string message = obj["errors"].First.Root["message"].ToString();
                    string error = obj["errors"].First.ToString();
                }

                result.EnsureSuccessStatusCode();
                if (result.IsSuccessStatusCode)
                    return result;
                else
                    return null;
            }
            catch (System.OperationCanceledException ex) { return null; }
            catch (System.Exception ex) { }

            return null;
        }

        public async static Task<HttpResponseMessage> PostAsyncHttpContent(string url, Object data, GrantType grantType, CancellationToken ctx)
        {
            try
            {

                SetDefaultHeaders(grantType);
                // Serialises with Newtonsoft.Json and sends UTF-8 JSON. ResponseContentRead
                // buffers the whole body before the await completes.
                StringContent content = new StringContent(JsonConvert.SerializeObject(data));
                HttpRequestMessage RequestMessage = new HttpRequestMessage(new HttpMethod("POST"), Url + url);
                RequestMessage.Content = new StringContent(JsonConvert.SerializeObject(data), Encoding.UTF8, "application/json");

                Task<HttpResponseMessage> response = POS_HttpClient.httpClient.SendAsync(RequestMessage, HttpCompletionOption.ResponseContentRead, ctx);

                HttpResponseMessage result = await response;
                // Runs before the status check below, so a non-success status goes straight to the
                // HttpRequestException catch and yields null.
                result.EnsureSuccessStatusCode();

                if (!response.Result.IsSuccessStatusCode)
                {
                    JObject obj = JObject.Parse(await result.Content.ReadAsStringAsync());
                    string message = obj["errors"].First.Root["message"].ToString();
                    string error = obj["errors"].First.ToString();
                }


                if (result.IsSuccessStatusCode)
                    return result;
                else
                    return null;
            }
            catch (System.OperationCanceledException ex)
            {
                // Cancellation aborts every request in flight on the shared client and then
                // rethrows. This is the only method here that passes cancellation to its caller.
                POS_HttpClient.httpClient.CancelPendingRequests();
                throw;
            }
            // A failed status or a network error is this request's own, so it returns null and
            // leaves the other callers' requests running.
            catch (System.Net.Http.HttpRequestException ex) { }
            catch (System.Exception ex)
            {
                // Any other unexpected error also cancels all pending requests on the shared
                // client before null is returned.
                POS_HttpClient.httpClient.CancelPendingRequests();
            }

            return null;
        }

        /// <summary>
        /// The string is serialised as a JSON string value, not sent as raw text. Only a 2xx status
        /// gives true; any exception, including cancellation, gives false.
        /// </summary>
        public async static Task<bool> PutAsyncTask(string url, string data, GrantType grantType, CancellationToken ctx)
        {
            try
            {
                SetDefaultHeaders(grantType);
                HttpResponseMessage response = await POS_HttpClient.httpClient.PutAsJsonAsync(Url + url, data, ctx);
                if (response.IsSuccessStatusCode)
                    return true;

                return false;
            }
            catch (System.Exception ex) { return false; }
        }


        /// <summary>
        /// Does not call SetDefaultHeaders, so it reuses whatever headers and Url the previous
        /// request left; on failure or cancellation it returns null.
        /// </summary>
        public async static Task<HttpResponseMessage> PatchAsync(string url, string data, CancellationToken ctx)
        {
            HttpResponseMessage response = null;
            try
            {
                // Disposing the request also disposes its content once the response is back.
                using (HttpRequestMessage RequestMessage = new HttpRequestMessage(new HttpMethod("PATCH"), Url + url))
                {
                    RequestMessage.Content = new StringContent(data, Encoding.UTF8, "application/json");
                    response = await POS_HttpClient.httpClient.SendAsync(RequestMessage, ctx);
                }

                // A non-success response is still returned to the caller, who must check its
                // status; only an exception leaves the result null.
                if (!response.IsSuccessStatusCode)
                {
                    JObject obj = JObject.Parse(await response.Content.ReadAsStringAsync());
                    string reasonPhrase = obj.Root["message"].ToString();
                    if (obj.Root.Contains("error")) { string reasonText = obj.Root["error"].ToString(); }
                    else if (obj.Root.Contains("errors")) { string reasonText = obj.Root["errors"].ToString(); }
                }
            }
            catch (System.OperationCanceledException ex) { }
            catch (System.Exception ex) { }

            return response;
        }

        /// <summary>
        /// Also skips SetDefaultHeaders. The using disposes the request and with it the caller's
        /// HttpContent, so data cannot be reused afterwards.
        /// </summary>
        public async static Task<HttpResponseMessage> PatchAsync(string url, HttpContent data, CancellationToken ctx)
        {
            HttpResponseMessage response = null;
            try
            {
                using (HttpRequestMessage RequestMessage = new HttpRequestMessage(new HttpMethod("PATCH"), Url + url))
                {
                    RequestMessage.Content = data;
                    response = await POS_HttpClient.httpClient.SendAsync(RequestMessage, ctx);
                }
            }
            catch (System.OperationCanceledException ex) { }
            catch (System.Exception ex) { }

            return response;
        }
        
        /// <summary>
        /// The headers are reset first, then Url is chosen: GrantType.none selects the client API
        /// prefix and any other grant type selects the token endpoint.
        /// </summary>
        private static void SetDefaultHeaders(GrantType granType)
        {
            try
            {
                POS_HttpClient.SetDefaultHeaders(granType, usertoken);
                if (granType == GrantType.none)
                    Url = APIAddress_Client;
                else
                    Url = APIAddress_Token;
            }
            catch (System.Exception ex)
            {

            }
        }

    }
}
