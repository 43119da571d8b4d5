// Stand-in for the shop's POS web service and its OAuth token endpoint, which can't be had here. It serves
// every path the barcode program calls from data.json: client credentials checked at oauth/token, bearer
// tokens with an expiry required on every data call, searches filtered by their query, look-ups by id and by
// sheet number, and the error bodies the program parses.
// Usage: mono PosService.exe [http://127.0.0.1:8080/] [data.json]
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace PosService
{
    public static class Program
    {
        private static JObject data;
        private static readonly Dictionary<string, DateTime> tokens = new Dictionary<string, DateTime>();
        private static readonly HashSet<string> refreshTokens = new HashSet<string>();
        private static readonly string[] sheets = { "purchase-orders", "purchase-inbounds", "stock-delivery-inbounds", "stock-delivery-outbounds" };

        public static void Main(string[] args)
        {
            string prefix = args.Length > 0 ? args[0] : "http://127.0.0.1:8080/";
            data = JObject.Parse(File.ReadAllText(args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.json")));
            var listener = new HttpListener();
            listener.Prefixes.Add(prefix);
            listener.Start();
            Console.WriteLine("POS service stand-in on " + prefix);
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                int status = 200;
                JToken body;
                try
                {
                    body = Handle(context.Request, ref status);
                }
                catch (Exception ex)
                {
                    status = 500;
                    body = Failure("server.error", ex.Message);
                }
                byte[] bytes = Encoding.UTF8.GetBytes(body.ToString(Formatting.None));
                context.Response.StatusCode = status;
                context.Response.ContentType = "application/json";
                context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                context.Response.Close();
            }
        }

        private static JObject Failure(string key, string message)
        {
            return new JObject { ["isSuccessful"] = false, ["message"] = message, ["error"] = key, ["errors"] = new JObject { [key] = message } };
        }

        private static JObject List(IEnumerable<JToken> items)
        {
            var list = new JArray(items);
            var pagination = new JObject { ["total"] = list.Count, ["count"] = list.Count, ["per_page"] = list.Count, ["current_page"] = 1, ["total_pages"] = 1 };
            return new JObject
            {
                ["isSuccessful"] = true, ["message"] = "", ["errors"] = new JArray(),
                ["values"] = new JObject { ["data"] = list, ["meta"] = new JObject { ["pagination"] = pagination } }
            };
        }

        private static JToken Find(string collection, string key, string value)
        {
            return data[collection].FirstOrDefault(item => string.Equals((string)item[key], value, StringComparison.OrdinalIgnoreCase));
        }

        private static JToken Handle(HttpListenerRequest request, ref int status)
        {
            string path = request.Url.AbsolutePath.Trim('/');
            if (path == "oauth/token" && request.HttpMethod == "POST")
                return Token(JObject.Parse(new StreamReader(request.InputStream).ReadToEnd()), ref status);

            if (!path.StartsWith("api/v1/"))
            {
                status = 404;
                return Failure("show.failed", "Not found.");
            }
            string authorization = request.Headers["Authorization"] ?? "";
            if (!authorization.StartsWith("Bearer ") || !tokens.TryGetValue(authorization.Substring(7), out DateTime expiry) || expiry < DateTime.Now)
            {
                status = 401;
                return Failure("auth", "Unauthenticated.");
            }

            string[] parts = path.Substring(7).Split('/');
            var query = request.QueryString;
            JToken found = null;
            switch (parts[0])
            {
                case "branches" when parts.Length == 1:
                    int perPage = int.TryParse(query["per_page"], out int n) ? n : 10;
                    var branches = List(data["branches"].Take(perPage));
                    branches["values"]["meta"]["pagination"]["total"] = data["branches"].Count();
                    return branches;
                case "products-set":
                    var ids = JArray.Parse(new StreamReader(request.InputStream).ReadToEnd()).Select(id => (string)id).ToList();
                    return List(data["products"].Where(p => ids.Contains((string)p["id"])));
                case "barcode-printer":
                    return List(Search(query).Take(int.TryParse(query["limit"], out int limit) ? limit : 10));
                case "branches":
                case "products":
                case "categories":
                case "suppliers":
                    found = parts.Length == 2 ? Find(parts[0], "id", parts[1]) : null;
                    if (found != null)
                        return new JObject { ["isSuccessful"] = true, ["values"] = new JArray(found) };
                    break;
                default:
                    if (sheets.Contains(parts[0]) && parts.Length == 3 && parts[1] == "sheet-number")
                        found = Find(parts[0], "sheet_number", parts[2]);
                    if (found != null)
                        return new JObject { ["isSuccessful"] = true, ["values"] = found };
                    break;
            }
            status = 404;
            return Failure("show.failed", "No record found for " + path.Substring(7) + ".");
        }

        /// <summary>
        /// Products whose field given in the query contains its value; with several fields, any of them.
        /// </summary>
        private static IEnumerable<JToken> Search(System.Collections.Specialized.NameValueCollection query)
        {
            var fields = new Dictionary<string, Func<JToken, IEnumerable<string>>>
            {
                { "name", p => new[] { (string)p["name"] } },
                { "description", p => new[] { (string)p["Description"] } },
                { "chinese_name", p => new[] { (string)p["chinese_name"] } },
                { "stock_no", p => new[] { (string)p["stock_no"] } },
                { "barcode", p => p["barcodes"]["data"].Select(b => (string)b["code"]) }
            };
            var asked = fields.Where(f => query[f.Key] != null).ToList();
            return data["products"].Where(p => asked.Any(f => f.Value(p).Any(v => v != null && v.IndexOf(query[f.Key], StringComparison.OrdinalIgnoreCase) >= 0)));
        }

        /// <summary>
        /// Issues a token for the client's credentials, or for a refresh token it issued before.
        /// </summary>
        private static JToken Token(JObject request, ref int status)
        {
            bool client = data["clients"].Any(c => (string)c["client_id"] == (string)request["client_id"] && (string)c["client_secret"] == (string)request["client_secret"]);
            bool refresh = (string)request["grant_type"] == "refresh_token" && refreshTokens.Contains((string)request["refresh_token"] ?? "");
            if (!client || ((string)request["grant_type"] != "client_credentials" && !refresh))
            {
                status = 401;
                return new JObject { ["message"] = "Client authentication failed", ["error"] = "invalid_client" };
            }
            int lifetime = (int)data["token_lifetime"];
            string token = Guid.NewGuid().ToString("N"), refreshToken = Guid.NewGuid().ToString("N");
            tokens[token] = DateTime.Now.AddSeconds(lifetime);
            refreshTokens.Add(refreshToken);
            return new JObject { ["token_type"] = "Bearer", ["access_token"] = token, ["expires_in"] = lifetime, ["refresh_token"] = refreshToken, ["user_id"] = 1 };
        }
    }
}
