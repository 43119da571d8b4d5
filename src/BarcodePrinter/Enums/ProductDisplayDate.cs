/*
 * Chooses which date to show, current or received, or Off to show none. Description gives each
 * member's display text.
 */
using System.ComponentModel;

namespace BarcodePrinter.Enums
{
    public enum ProductDisplayDate
    {
        // Display Product Details
        [Description("Current Date")]
        CurrentDate,
        [Description("Received Date")]
        ReceivedDate,
        [Description("Off")]
        Off
    }
}
