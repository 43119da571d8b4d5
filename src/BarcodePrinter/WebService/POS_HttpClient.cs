/*
 * Holds one HttpClient shared by the whole process, which every POS_WebService request goes
 * through. initialize sets its base address from ApiSyncSettings.WebApiHost. SetDefaultHeaders
 * rewrites the shared default headers before each request, so each request carries the headers of
 * the last call.
 */
using Barcode_Printer.Enums;
using BarcodePrinter;
using BarcodePrinter.Repositories;
using System;
using System.Net.Http;
using System.Net.Http.Headers;

namespace BarcodePrinter.WebService
{
    public static class POS_HttpClient
    {
        public static readonly HttpClient httpClient;
        public static string BaseAddress { get; set; }
        public static string APIAddress_Client { get; set; }
        public static string APIAddress_Token { get; set; }
        public static string Url { get; set; }

        static POS_HttpClient()
        {
            httpClient = new HttpClient();
        }

        public static void initialize()
        {
            BaseAddress = ApiSyncSettings.WebApiHost;
             // The Uri constructor throws if the host is not absolute. HttpClient accepts a new
             // BaseAddress only before its first request.
             httpClient.BaseAddress = new Uri(BaseAddress);
        }

        public static void SetDefaultHeaders(GrantType granType, UserTokenRepository usertoken)
        {
            try
            {
                // Clearing first removes the previous call's Authorization header, so a token
                // request does not carry an old bearer token.
                httpClient.DefaultRequestHeaders.Clear();
                httpClient.DefaultRequestHeaders.Accept.Clear();
                httpClient.DefaultRequestHeaders.Accept.Add(new MediaTypeWithQualityHeaderValue("application/json"));
                httpClient.DefaultRequestHeaders.TryAddWithoutValidation("Content-Type", "application/json");
               httpClient.DefaultRequestHeaders.Add("Branch", ApiSyncSettings.SyncBranch_ID.ToString());
                httpClient.DefaultRequestHeaders.Add("User-Agent", ApiSyncSettings.user_agent);


                // Only GrantType.none requests get the bearer token; any other grant type is sent
                // without Authorization.
                if (granType == GrantType.none)
                {
                    httpClient.DefaultRequestHeaders.Add("Authorization", "Bearer " + usertoken.authorization);
                }

            }
            catch (System.Exception ex)
            {

            }
        }
    }
}
