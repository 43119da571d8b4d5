/*
 * Barcode symbology choices with explicitly set integer values that are not contiguous.
 */
namespace BarcodePrinter.Enums
{
    public enum BarcodeTypes
    {
        EAN13 = 1,
        CODE128B = 24,
        CODE128C = 25
    }
}
