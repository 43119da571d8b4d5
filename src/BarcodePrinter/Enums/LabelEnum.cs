/*
 * Six label field choices, each with display text in a Description attribute. Members take the
 * implicit values 0 to 5 in declared order.
 */
using System.ComponentModel;

namespace BarcodePrinter.Enums
{
    public enum LabelEnum
    {
        [Description("Product Price")]
        ProductPrice,
        [Description("Product Name")]
        ProductName,
        [Description("Branch Code")]
        BranchCode,
        [Description("Other Information")]
        OtherInformation,
        [Description("Memo")]
        Memo,
        [Description("Barcode")]
        Barcode
    }
}
