/*
 * Price kind choices with Description display text. Implicit values run from 0 to 2 in declared
 * order.
 */
using System.ComponentModel;

namespace BarcodePrinter.Enums
{
    public enum PriceType
    {
        [Description("Selling Price")]
        SellingPrice,
        [Description("Wholesale Price")]
        WholeSalePrice,
        [Description("Purchase Price")]
        PurchasePrice
    }
}
