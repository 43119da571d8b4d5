/*
 * Holds the settings for syncing with the server: host, branch and location, paging sizes, the
 * last sync time, and the client credential and token values with their date.
 */
using System;

namespace BarcodePrinter.Models
{
    public class SyncSetting
    {
        public int ItemsPerPage { get; set; }
        /// <summary>
        /// Ignore lets a JSON null be skipped instead of failing on the non-nullable DateTime, so
        /// LastSyncDate then keeps its default.
        /// </summary>
        [Newtonsoft.Json.JsonProperty(NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public DateTime LastSyncDate { get; set; }
        public int? DefaultUserId { get; set; }
        public String Host { get; set; }
        public Int32 BranchId { get; set; }
        public Int32 LocationId { get; set; }
        public String ClientID { get; set; }
        public String CliTerSec { get; set; }
        public int MaxItemsPerBatch { get; set; }
        public String PingHost { get; set; }
        public String CliAccTkn { get; set; }
        public String CliRefTkn { get; set; }
        public DateTime CliValDte { get; set; }
    }
}
