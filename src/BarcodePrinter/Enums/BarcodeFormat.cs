/*
 * Label format choices: two preset sizes and Custom, each with its display text in a Description
 * attribute.
 */
using System.ComponentModel;

namespace BarcodePrinter.Enums
{
    public enum BarcodeFormat
    {
        [Description("30x20")]
        Default30x20,
        [Description("30x25")]
        Default30x25,
        [Description("Custom")]
        Custom
    }
}
