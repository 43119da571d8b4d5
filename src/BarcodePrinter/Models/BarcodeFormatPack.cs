/*
 * Bundles a label layout's element models and panel with a scale and a format name; the
 * parameterless constructor takes the format from UserSettings.Instance.Format.
 */
namespace BarcodePrinter.Models
{
    public class BarcodeFormatPack
    {
        public System.Collections.Generic.List<BaseBarcodeLabelModel> BaseBarcodeLabelModelList { get; set; }
        public PanelModel PanelModel { get; set; }

        public BarcodeFormatPack() : this(UserSettings.Instance.Format) { }
        /// <summary>
        /// Field initialisers run before either constructor body, so Scale starts at 2 and the
        /// empty Format is then overwritten by the argument.
        /// </summary>
        public double Scale = 2;
        public string Format = "";

        public BarcodeFormatPack(string _format)
        {
            Format = _format;
        }
    }
}
