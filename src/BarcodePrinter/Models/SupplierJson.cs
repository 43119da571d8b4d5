/*
 * Gives a supplier record, with property names that match the JSON keys.
 */
namespace BarcodePrinter.Models
{
    public class SupplierJson
    {
        public int id { get; set; }
        public string code { get; set; }
        public string full_name { get; set; }
        public string chinese_name { get; set; }
        public string owner_name { get; set; }
        public string contact { get; set; }
        public string address { get; set; }
        public string landline { get; set; }
        /// <summary>
        /// Typed as object, so it accepts null or a value of any JSON type.
        /// </summary>
        public object telephone { get; set; }
        public string fax { get; set; }
        public string mobile { get; set; }
        public string email { get; set; }
        public string website { get; set; }
        public int term { get; set; }
        public int status { get; set; }
        public string contact_person { get; set; }
        public string memo { get; set; }
        /// <summary>
        /// Related users and the creation source are LinkTo references.
        /// </summary>
        public LinkTo created_from { get; set; }
        public LinkTo created_by { get; set; }
        public LinkTo modified_by { get; set; }

        [Newtonsoft.Json.JsonProperty("deleted_at")]
        public object DeletedAt { get; set; }
    }
}
