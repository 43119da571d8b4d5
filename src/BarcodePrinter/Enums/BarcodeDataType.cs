/*
 * Two-value enum; each member's Description attribute holds its display text.
 */
using System.ComponentModel;

namespace BarcodePrinter.Enums
{
    public enum BarcodeDataType
    {
        [Description("System Barcode")]
        SystemBarcode,
        [Description("Client Barcode")]
        ClientBarcode
    }
}
