/*
 * Newtonsoft.Json mapping for a product record and its nested collections. Each collection (units,
 * barcodes, prices, branches, locations, summaries, taxes) is wrapped in a small class with a
 * single data list, matching JSON of the form {"data": [...]}. Each list element links to a branch
 * or unit of measure through LinkTo. Quantities, prices, dimensions and percentages are declared
 * as strings, so they bind as text and any numeric parsing is left to the code that reads them.
 */
using BarcodePrinter.Models;
using Newtonsoft.Json;
using System.Collections.Generic;

namespace BarcodePrinter.JsonEntities
{
    public class ProductJson
    {
        [JsonProperty("id")]
        public int Id { get; set; }

        [JsonProperty("stock_no")]
        public string Stock_No { get; set; }

        /// <summary>
        /// The key is written here as "Supplier_Sku". Newtonsoft falls back to a case-insensitive
        /// name match when deserializing, so a lowercase supplier_sku key still binds.
        /// </summary>
        [JsonProperty("Supplier_Sku")]
        public string supplier_sku { get; set; }

        [JsonProperty("name")]
        public string Name { get; set; }

        [JsonProperty("Description")]
        public string Description { get; set; }

        [JsonProperty("chinese_name")]
        public string Chinese_Name { get; set; }

        [JsonProperty("senior")]
        public int Senior { get; set; }

        [JsonProperty("status")]
        public int Status { get; set; }

        [JsonProperty("memo")]
        public string Memo {get; set;}

        [JsonProperty("created_from")]
        public LinkTo Created_From { get; set; }

        [JsonProperty("created_by")]
        public LinkTo Created_by { get; set; }

        [JsonProperty("modified_by")]
        public LinkTo Modified_by { get; set; }

        [JsonProperty("supplier")]
        public LinkTo Supplier { get; set; }

        [JsonProperty("category")]
        public LinkTo Category { get; set; }

        [JsonProperty("brand")]
        public LinkTo Brand { get; set; }

        [JsonProperty("units")]
        public Units Units { get; set; }

        [JsonProperty("barcodes")]
        public Barcodes Barcodes { get; set; }

        [JsonProperty("prices")]
        public Prices Prices { get; set; }

        [JsonProperty("branches")]
        public Branches Branches { get; set; }

        [JsonProperty("locations")]
        public Locations Locations { get; set; }

        /// <summary>
        /// The summaries key binds to this property, so per-branch stock quantities are read from
        /// summaries, not from an inventories key.
        /// </summary>
        [JsonProperty("summaries")]
        public Inventories Inventories { get; set; }

        [JsonProperty("taxes")]
        public Taxes Taxes { get; set; }

        /// <summary>
        /// The three timestamps are typed object, so any token shape binds without a type error;
        /// code reading them has to check the runtime type it gets.
        /// </summary>
        [JsonProperty("deleted_at")]
        public object DeletedAt { get; set; }

        [JsonProperty("created_at")]
        public object CreatedAt { get; set; }

        [JsonProperty("updated_at")]
        public object UpdatedAt { get; set; }

        /// <summary>
        /// The latest_purchase_date key carries a list here: one ReceivedDate per branch id, each
        /// again holding a latest_purchase_date string.
        /// </summary>
        [JsonProperty("latest_purchase_date")]
        public List<ReceivedDate> ReceivedDates { get; set; }
    }

    public class Unit
    {
        [JsonProperty("qty")]
        public string Qty { get; set; }

        [JsonProperty("length")]
        public string Length { get; set; }

        [JsonProperty("width")]
        public string Width { get; set; }

        [JsonProperty("height")]
        public string Height { get; set; }

        [JsonProperty("weight")]
        public string Weight { get; set; }

        /// <summary>
        /// Nullable, so a missing or null Default key leaves it null instead of 0.
        /// </summary>
        [JsonProperty("Default")]
        public int? Default { get; set; }

        [JsonProperty("uom")]
        public LinkTo UOM { get; set; }
    }

    /// <summary>
    /// Wrapper for the units array; Barcodes, Prices, Branches, Locations, Inventories and Taxes
    /// repeat the same single data list pattern.
    /// </summary>
    public class Units
    {
        public List<Unit> data { get; set; }
    }

    public class Barcode
    {
        [JsonProperty("code")]
        public string Code { get; set; }

        [JsonProperty("memo")]
        public string Memo { get; set; }

        [JsonProperty("uom")]
        public LinkTo UOM { get; set; }
    }

    public class Barcodes
    {
        public List<Barcode> data { get; set; }
    }

    /// <summary>
    /// One price row per branch, linked through Branch; every price tier is kept as text.
    /// </summary>
    public class Price
    {
        [JsonProperty("purchase_price")]
        public string Purchase_Price { get; set; }

        [JsonProperty("selling_price")]
        public string selling_price { get; set; }

        [JsonProperty("wholesale_price")]
        public string Wholesale_Price { get; set; }

        [JsonProperty("price_a")]
        public string Price_a { get; set; }

        [JsonProperty("price_b")]
        public string Price_b { get; set; }

        [JsonProperty("price_c")]
        public string Price_c { get; set; }

        [JsonProperty("price_d")]
        public string Price_d { get; set; }

        [JsonProperty("Price_e")]
        public string Price_e { get; set; }

        [JsonProperty("editable")]
        public int Editable { get; set; }

        [JsonProperty("branch")]
        public LinkTo Branch { get; set; }
    }

    public class Prices
    {
        public List<Price> data { get; set; }
    }

    /// <summary>
    /// Per-branch status entry in the product's branches list.
    /// </summary>
    public class BranchStatus
    {
        [JsonProperty("status")]
        public int Status { get; set; }

        [JsonProperty("branch")]
        public LinkTo Branch { get; set; }
    }

    public class Branches
    {
        public List<BranchStatus> data { get; set; }
    }

    public class Location
    {
        [JsonProperty("min")]
        public string Min { get; set; }

        [JsonProperty("max")]
        public string Max { get; set; }

        [JsonProperty("branch")]
        public LinkTo Branch { get; set; }
    }

    public class Locations
    {
        public List<Location> data { get; set; }
    }

    /// <summary>
    /// Per-branch stock row read from the summaries array; all three quantities are text.
    /// </summary>
    public class Inventory
    {
        [JsonProperty("reserved_qty")]
        public string Reserved_Qty { get; set; }

        [JsonProperty("requested_qty")]
        public string Requested_Qty { get; set; }

        [JsonProperty("qty")]
        public string Qty { get; set; }

        [JsonProperty("branch")]
        public LinkTo Branch { get; set; }
    }

    public class Inventories
    {
        public List<Inventory> data { get; set; }
    }

    public class Tax
    {
        [JsonProperty("id")]
        public int Id { get; set; }

        [JsonProperty("name")]
        public string Name { get; set; }

        [JsonProperty("percentage")]
        public string Percentage { get; set; }

        /// <summary>
        /// Typed string, so code reading it compares text rather than a bool.
        /// </summary>
        [JsonProperty("is_inclusive")]
        public string Is_Inclusive { get; set; }
    }

    public class Taxes
    {
        public List<Tax> data { get; set; }
    }

    /// <summary>
    /// Branch here is a raw long id, not a LinkTo like the other branch references.
    /// </summary>
    public class ReceivedDate
    {
        [JsonProperty("branch")]
        public long Branch { get; set; }

        [JsonProperty("latest_purchase_date")]
        public string Received_Date { get; set; }
    }
}
