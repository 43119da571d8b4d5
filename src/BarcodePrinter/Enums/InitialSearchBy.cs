/*
 * Search field choices, each with display text in a Description attribute. All is first, so it
 * takes value 0 and is the enum's default.
 */
using System.ComponentModel;

namespace BarcodePrinter.Enums
{
    public enum InitialSearchBy
    {
        [Description("All")]
        All,
        [Description("Barcode")]
        Barcode,
        [Description("Stock No.")]
        StockNo,
        [Description("Product Name")]
        ProductName,
        [Description("Description")]
        Description,
        [Description("Chinese Name")]
        ChineseName
    }
}
