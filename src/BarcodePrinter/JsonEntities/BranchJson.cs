/*
 * Newtonsoft.Json mapping for a branch record. Top-level fields bind by property name, and the
 * JsonProperty attributes pin the snake_case keys. Nested branch entries arrive wrapped in a
 * details object, whose data array holds branchdetail items. Those items repeat the top-level
 * fields but read the business name from business_name instead of businessname.
 */
using BarcodePrinter.Models;
using Newtonsoft.Json;
using System.Collections.Generic;

namespace BarcodePrinter.JsonEntities
{
    public class BranchJson
    {
        public long id { get; set; }
        public string code { get; set; }
        public string name { get; set; }
        public string address { get; set; }
        public string contact { get; set; }
        public string businessname { get; set; }

        [JsonProperty("created_by")]
        public LinkTo created_by { get; set; }

        [JsonProperty("modified_by")]
        public LinkTo modified_by { get; set; }

        [JsonProperty("details")]
        public detail details { get; set; }

        /// <summary>
        /// Typed as object so a deleted_at value of any JSON shape, including null, binds without a
        /// type mismatch.
        /// </summary>
        [JsonProperty("deleted_at")]
        public object DeletedAt { get; set; }

        public class branchdetail
        {
            public int id { get; set; }
            public string code { get; set; }
            public string name { get; set; }
            public string address { get; set; }
            public string contact { get; set; }
            public string business_name { get; set; }

            [JsonProperty("created_by")]
            public LinkTo created_by { get; set; }

            [JsonProperty("modified_by")]
            public LinkTo modified_by { get; set; }
        }

        /// <summary>
        /// Wrapper matching a details object of the form {"data": [...]}.
        /// </summary>
        public class detail
        {
            public List<branchdetail> data { get; set; }
        }
    }
}
