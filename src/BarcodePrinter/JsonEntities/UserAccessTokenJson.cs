/*
 * Newtonsoft.Json shapes for the token endpoint. UserAccessTokenJson is read from the response,
 * with the expires_in key bound as a string into expiresIn. RefreshToken is the request body that
 * UserTokenRepository posts for a refresh.
 */
using Newtonsoft.Json;
using System;

namespace BarcodePrinter.JsonEntities
{
    public class UserAccessTokenJson
    {
        public string token_type { get; set; }
        public long user_id { get; set; }

        [JsonProperty("access_token")]
        public string token { get; set; }

        [JsonProperty("expires_in")]
        public string expiresIn { get; set; }

        /// <summary>
        /// JsonIgnore keeps this DateTime out of binding, so the expires_in key feeds only
        /// expiresIn above.
        /// </summary>
        [JsonIgnore]
        public DateTime expires_in { get; set; }

        [JsonProperty("refresh_token")]
        public string refresh_token { get; set; }
    }

    public class RefreshToken
    {
        [JsonProperty("grant_type")]
        public string GrantType { get; set; }

        [JsonProperty("refresh_token")]
        public string Refreshtoken { get; set; }

        [JsonProperty("client_id")]
        public string ClientID { get; set; }

        [JsonProperty("client_secret")]
        public string ClientSecret { get; set; }
    }
}
