/*
 * Barcode element with fixed defaults: visible, named barCode, placed at the origin, 115 wide by
 * 55 high.
 */
using BarcodePrinter.Enums;

namespace BarcodePrinter.Models
{
    public class BarcodeModel : BaseBarcodeLabelModel
    {
        public BarcodeModel()
        {
            Visible = true;
            Name = "barCode";
            Location = new System.Drawing.Point(0, 0);
            Height = 55;
            Width = 115;
        }
    }
}
