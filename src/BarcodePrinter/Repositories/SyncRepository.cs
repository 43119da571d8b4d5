/*
 * Base for repositories that exchange JSON with the web service through POS_WebService. Every
 * request method catches all exceptions, including cancellation, and reports failure as 0 or null
 * instead of throwing. A 0 or null result therefore covers network errors, cancellation and empty
 * replies alike. Replies are expected to wrap their payload in a values object: pushes read
 * values.count, posts read values.data, and typed single pulls deserialize values itself.
 */
using BarcodePrinter.Interfaces;
using BarcodePrinter.Models;
using BarcodePrinter.WebService;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;

namespace BarcodePrinter.Repositories
{
    public abstract class SyncRepository : IRepository
    {
        /// <summary>
        /// Shared static token, separate from the ctx that each method takes as a parameter.
        /// </summary>
        public static CancellationToken CancellationToken;

        #region Requests
        /// <summary>
        /// Returns the count the server reports for pushed data; for example,
        /// {"values":{"count":5}} yields 5. A null response, a failed status, an empty values
        /// object or cancellation yields 0.
        /// </summary>
        public async Task<int> PushDataAsync<T>(string url, T data, CancellationToken ctx) where T : class
        {
            int resultCount = 0;

            try
            {
                HttpResponseMessage response = await POS_WebService.PostAsJsonAsync(url, data, ctx);

                // Cancellation is checked after the await, so a completed response is discarded if
                // cancellation was requested in the meantime.
                if (ctx.IsCancellationRequested) return 0;

                if (response == null) return resultCount;

                if (response.IsSuccessStatusCode)
                {
                    string content = response.Content.ReadAsStringAsync().Result;

                    JObject jObject = JObject.Parse(content);
                    JToken jValues = jObject["values"];

                    // A missing values key makes jValues null; the exception this raises is
                    // caught, so the result is still 0.
                    if (jValues.HasValues)
                    {
                        JToken countResult = jValues["count"];
                        resultCount = countResult.Value<int>();
                    }
                }

                return resultCount;
            }
            catch (OperationCanceledException) { }
            catch (Exception) { }

            return resultCount;
        }

        /// <summary>
        /// Like PushDataAsync, but deserializes values.data into T; an empty values object, a
        /// failed status or any exception returns null.
        /// </summary>
        public async Task<T> PostDataAsync<T>(string url, object data, CancellationToken ctx) where T : class
        {
            try
            {
                HttpResponseMessage response = await POS_WebService.PostAsJsonAsync(url, data, ctx);

                if (ctx.IsCancellationRequested) return null;
                if (response == null) return null;

                if (response.IsSuccessStatusCode)
                {
                    string content = response.Content.ReadAsStringAsync().Result;

                    JObject jObject = JObject.Parse(content);

                    if (jObject["values"].HasValues)
                        return JsonConvert.DeserializeObject<T>(jObject["values"]["data"].ToString());
                }
            }
            catch (OperationCanceledException) { }
            catch (Exception) { }

            return null;
        }

        /// <summary>
        /// Fetches a RootObject&lt;T&gt; envelope and returns it only when its isSuccessful flag is
        /// set. A null envelope throws inside the try, so it also ends as null.
        /// </summary>
        public virtual async Task<RootObject<T>> PullDataAsync<T>(string url, CancellationToken ctx) where T : class
        {
            try
            {
                RootObject<T> rootObject = await POS_WebService.GetAsyncT<RootObject<T>>(url, ctx);

                if (ctx.IsCancellationRequested) return null;

                if (rootObject.isSuccessful) return rootObject;
            }
            catch (OperationCanceledException) { }
            catch (Exception) { }

            return null;
        }

        /// <summary>
        /// Unlike PostDataAsync, this does not look for values.data: it deserializes the whole
        /// values token into T.
        /// </summary>
        public virtual async Task<T> PullSingleDataAsync<T>(string url, CancellationToken ctx) where T : class
        {
            try
            {
                string content = await POS_WebService.GetAsyncString(url, ctx);

                if (ctx.IsCancellationRequested) return null;

                if (content != null)
                {
                    JObject jObject = JObject.Parse(content);
                    // A missing values key throws on ToString, and the catch turns that into null.
                    return JsonConvert.DeserializeObject<T>(jObject["values"].ToString());
                }
            }
            catch (OperationCanceledException) { }
            catch (Exception) { }

            return null;
        }

        /// <summary>
        /// Returns the raw response body unparsed, or null on cancellation, a null body or any
        /// exception.
        /// </summary>
        public virtual async Task<string> PullSingleDataAsync(string url, CancellationToken ctx)
        {
            try
            {
                string content = await POS_WebService.GetAsyncString(url, ctx);

                if (ctx.IsCancellationRequested) return null;

                if (content != null)
                {
                    return content;
                }
            }
            catch (OperationCanceledException) { }
            catch (Exception) { }

            return null;
        }
        #endregion
    }
}
