/*
 * Chooses which product name to show: ProductName, ChineseName or Both, each with Description
 * display text.
 */
using System.ComponentModel;

namespace BarcodePrinter.Enums
{
    public enum ProductDispayName
    {
        // Display Product Details
        [Description("Product Name")]
        ProductName,
        [Description("Chinese Name")]
        ChineseName,
        [Description("Both")]
        Both
    }
}
