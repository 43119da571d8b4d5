/*
 * Newtonsoft.Json mapping for a category, with parent, creator and modifier held as LinkTo
 * references.
 */
using Newtonsoft.Json;
using System;

namespace BarcodePrinter.Models
{
    public class CategoryJson
    {
        public long id { get; set; }

        public string code { get; set; }

        public string name { get; set; }

        public LinkTo parent { get; set; }

        public LinkTo creator { get; set; }

        public LinkTo modifier { get; set; }

        [JsonProperty("deleted_at")]
        public object DeletedAt { get; set; }

        /// <summary>
        /// Unlike deleted_at, both timestamps are DateTimeOffset, so a missing key leaves the
        /// default value and a null value fails deserialization.
        /// </summary>
        [JsonProperty("created_at")]
        public DateTimeOffset CreatedAt { get; set; }

        [JsonProperty("updated_at")]
        public DateTimeOffset UpdatedAt { get; set; }
    }
}
