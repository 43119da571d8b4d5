/*
 * Gives the shapes that Json.NET fills from a purchase inbound record: the sheet header, nested
 * links, value/label pairs, date objects and the detail lines. The detail lines sit one level down
 * under "details" then "data". Money and quantity fields are strings, so callers must parse them
 * before doing arithmetic.
 */
using System;
using System.Collections.Generic;

namespace BarcodePrinter.Models
{
    using Newtonsoft.Json;
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// Header of one purchase inbound sheet. Each JsonProperty name is the JSON key.
    /// </summary>
    public class PurchaseInboundJson
    {
        [JsonProperty("id")]
        public long Id { get; set; }

        [JsonProperty("sheet_number")]
        public string SheetNumber { get; set; }

        /// <summary>
        /// Related records such as the creator, location and supplier arrive as LinkTo objects with
        /// an id and a link, not as full records.
        /// </summary>
        [JsonProperty("created_from")]
        public LinkTo CreatedFrom { get; set; }

        [JsonProperty("created_by")]
        public LinkTo CreatedBy { get; set; }

        [JsonProperty("modified_by")]
        public LinkTo ModifiedBy { get; set; }

        [JsonProperty("audited_by")]
        public LinkTo AuditedBy { get; set; }

        [JsonProperty("for_location")]
        public LinkTo ForLocation { get; set; }

        [JsonProperty("supplier")]
        public LinkTo Supplier { get; set; }

        /// <summary>
        /// Coded fields such as the payment method arrive as a numeric value with a display label.
        /// </summary>
        [JsonProperty("payment_method")]
        public JsonValue PaymentMethod { get; set; }

        [JsonProperty("term")]
        public long Term { get; set; }

        [JsonProperty("dr_no")]
        public string DrNo { get; set; }

        [JsonProperty("supplier_invoice_no")]
        public string SupplierInvoiceNo { get; set; }

        [JsonProperty("supplier_box_count")]
        public string SupplierBoxCount { get; set; }

        /// <summary>
        /// The same AuditedDate shape is used for the audited, transaction, created and updated
        /// times.
        /// </summary>
        [JsonProperty("audited_date")]
        public AuditedDate AuditedDate { get; set; }

        [JsonProperty("transaction_date")]
        public AuditedDate TransactionDate { get; set; }

        [JsonProperty("transaction_type")]
        public JsonValue TransactionType { get; set; }

        [JsonProperty("approval_status")]
        public JsonValue ApprovalStatus { get; set; }

        [JsonProperty("total_amount")]
        public string TotalAmount { get; set; }

        [JsonProperty("remarks")]
        public string Remarks { get; set; }

        /// <summary>
        /// Typed as object, so it takes null or any JSON token without a fixed type.
        /// </summary>
        [JsonProperty("deleted_at")]
        public object DeletedAt { get; set; }

        [JsonProperty("created_at")]
        public AuditedDate CreatedAt { get; set; }

        [JsonProperty("updated_at")]
        public AuditedDate UpdatedAt { get; set; }

        [JsonProperty("remaining_amount")]
        public string RemainingAmount { get; set; }

        [JsonProperty("transactionable_id")]
        public object TransactionableId { get; set; }

        [JsonProperty("transactionable_type")]
        public object TransactionableType { get; set; }

        /// <summary>
        /// The detail lines are wrapped in an object under "details", with the list itself under
        /// its "data" key.
        /// </summary>
        [JsonProperty("details")]
        public ProductInboundDetails Details { get; set; }
    }

    public class ProductInboundDetails
    {
        [JsonProperty("data")]
        public List<ProductInboundDetail> Data { get; set; }
    }

    /// <summary>
    /// One detail line. The product and unit are LinkTo references, and every number (quantities,
    /// prices, four discounts, ma_cost) is a string.
    /// </summary>
    public class ProductInboundDetail
    {
        [JsonProperty("id")]
        public long Id { get; set; }

        [JsonProperty("product")]
        public LinkTo Product { get; set; }

        [JsonProperty("unit")]
        public LinkTo Unit { get; set; }

        [JsonProperty("unit_qty")]
        public string UnitQty { get; set; }

        [JsonProperty("qty")]
        public string Qty { get; set; }

        [JsonProperty("oprice")]
        public string Oprice { get; set; }

        [JsonProperty("price")]
        public string Price { get; set; }

        [JsonProperty("discount1")]
        public string Discount1 { get; set; }

        [JsonProperty("discount2")]
        public string Discount2 { get; set; }

        [JsonProperty("discount3")]
        public string Discount3 { get; set; }

        [JsonProperty("discount4")]
        public string Discount4 { get; set; }

        [JsonProperty("remarks")]
        public string Remarks { get; set; }

        [JsonProperty("deleted_at")]
        public object DeletedAt { get; set; }

        [JsonProperty("transactionable_id")]
        public object TransactionableId { get; set; }

        [JsonProperty("transactionable_type")]
        public object TransactionableType { get; set; }

        [JsonProperty("ma_cost")]
        public string MaCost { get; set; }
    }

    /// <summary>
    /// A numeric code together with its text label.
    /// </summary>
    public class JsonValue
    {
        [JsonProperty("value")]
        public long Value { get; set; }

        [JsonProperty("label")]
        public string Label { get; set; }
    }

    /// <summary>
    /// Date is read into a DateTimeOffset, and the timezone name and type are kept as separate
    /// fields.
    /// </summary>
    public class AuditedDate
    {
        [JsonProperty("date")]
        public DateTimeOffset Date { get; set; }

        [JsonProperty("timezone_type")]
        public long TimezoneType { get; set; }

        [JsonProperty("timezone")]
        public string Timezone { get; set; }
    }

    /// <summary>
    /// Has the same value/label shape as JsonValue.
    /// </summary>
    public class GroupType
    {
        [JsonProperty("value")]
        public long Value { get; set; }

        [JsonProperty("label")]
        public string Label { get; set; }
    }
}
