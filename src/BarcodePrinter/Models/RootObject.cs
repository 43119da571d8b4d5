using System;
using System.Collections.Generic;
#pragma warning disable IDE1006

namespace BarcodePrinter.Models
{
    public class RootObject<T> where T : class
    {
        public bool isSuccessful { get; set; }
        public Values<T> values { get; set; }
        public string message { get; set; }
        public List<object> errors { get; set; }
    }

    public class Meta
    {
        public Pagination pagination { get; set; }
    }

    public class Pagination
    {
        public int total { get; set; }
        public int count { get; set; }
        public int per_page { get; set; }
        public int current_page { get; set; }
        public int total_pages { get; set; }
        /// <summary>
        /// Ignored by Json.NET, so links never comes from the response and is filled by code, for
        /// example from GetLinksPerPage.
        /// </summary>
        [Newtonsoft.Json.JsonIgnore]
        public List<String> links { get; set; }        
    }

    /// <summary>
    /// Inherits pagination from Meta and also holds a nested meta object read from the "Meta" key.
    /// </summary>
    public class Values<T> : Meta where T : class
    {
        [Newtonsoft.Json.JsonProperty("data")]
        public List<T> data { get; set; }

        [Newtonsoft.Json.JsonProperty("Meta")]
        public Meta meta { get; set; }
    }

    public class LinkTo
    {
        /// <summary>
        /// Nullable, so a missing or null id stays null instead of becoming 0.
        /// </summary>
        [Newtonsoft.Json.JsonProperty("id")]
        public Int64? _id { get; set; }
        public String link { get; set; }
    }

    public class PageLinks
    {
        [Newtonsoft.Json.JsonProperty("previous")]
        public String Previous { get; set; }

        [Newtonsoft.Json.JsonProperty("next")]
        public String Next { get; set; }
    }
}
