/*
 * Flags enum where each column is one bit, so columns can be combined with bitwise OR and tested
 * with HasFlag.
 */
using System;
using System.ComponentModel;

namespace BarcodePrinter.Enums
{

    [Flags]
    public enum ProductSearchColumns
    {
        /// <summary>
        /// Only Barcode carries the project's RequiredAttribute.
        /// </summary>
        [Required]
        [Description("Barcode")]
        BarcodeColumn = 1 << 0,
        [Description("Product Name")]
        ProductNameColumn = 1 << 1,
        [Description("Chinese Name")]
        ChineseNameColumn = 1 << 2,
        [Description("Description")]
        DescriptionColumn = 1 << 3,
        [Description("Cost")]
        CostColumn = 1 << 4,
        [Description("Selling Price")]
        SellingPriceColumn = 1 << 5,
        [Description("Big Quantity")]
        BigQuantityColumn = 1 << 6,
        /// <summary>
        /// All equals 127, which is bits 0 to 6. A new column must also be ORed in here to be part
        /// of All.
        /// </summary>
        [Description("All")]
        All = BarcodeColumn | ProductNameColumn | ChineseNameColumn | DescriptionColumn | CostColumn | SellingPriceColumn | BigQuantityColumn
    }
}
