/*
 * Declares the dispatch interface that COM clients use to draw barcodes, one method per symbology.
 * Each method takes a target stream object, the value to encode, x and y offsets, width, height
 * and dpi, followed by options for that symbology. Printer implements every method by building a
 * PostScript line from these arguments.
 */
using System;
using System.Runtime.InteropServices;

namespace ZENMETEC.BarCodePrinter
{
    /// <summary>
    /// Only IDispatch is exposed, so calls are dispatched by DispId. The ids run 0x201–0x209,
    /// 0x210–0x219, 0x220–0x229 and 0x230–0x231, skipping 0x20A–0x20F, 0x21A–0x21F and 0x22A–0x22F,
    /// for 31 methods. Clients that bind by these ids or by the Guid depend on them staying fixed.
    /// </summary>
    [ComVisible(true), Guid("83F45FF6-083A-49ef-880A-0A291D3E9A48")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IPrinter
    {
        /// <summary>
        /// Every method starts with these seven parameters in this order; guardwhitespace appears
        /// only on the two EAN methods.
        /// </summary>
        [DispId(0x00000201)]
        void SetBC_EAN8(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool guardwhitespace);

        [DispId(0x00000202)]
        void SetBC_EAN13(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool guardwhitespace);

        [DispId(0x00000203)]
        void SetBC_UPC_A(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext);

        [DispId(0x00000204)]
        void SetBC_UPC_E(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext);

        /// <summary>
        /// includecheck is passed on as the includecheck option; the MSI and rationalized Codabar
        /// methods call the same flag inclcheck.
        /// </summary>
        [DispId(0x00000205)]
        void SetBC_Interleaved2of5(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool includecheck);

        [DispId(0x00000206)]
        void SetBC_Code2of5(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool includecheck);

        /// <summary>
        /// Code 11 alone takes colour, border and text-offset parameters. Colours are strings that
        /// Printer writes inside PostScript parentheses, and textyoffset is an integer.
        /// </summary>
        [DispId(0x00000207)]
        void SetBC_Code11(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool includecheck, string barcolor, int textyoffset, string textcolor, string backgroundcolor, bool showborder, string bordercolor);

        [DispId(0x00000208)]
        void SetBC_Code39(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool includecheck);

        [DispId(0x00000209)]
        void SetBC_Code93(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool includecheck);

        /// <summary>
        /// alttext and textalign are strings; Printer writes them to the /alttext and /textxalign
        /// dictionary keys.
        /// </summary>
        [DispId(0x00000210)]
        void SetBC_Code128(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, string alttext, string textalign);

        [DispId(0x00000211)]
        void SetBC_ISBN(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext);

        /// <summary>
        /// The Limited, Expanded and Stacked DataBar methods take nothing beyond the seven common
        /// parameters.
        /// </summary>
        [DispId(0x00000212)]
        void SetBC_DataBar_Limited(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi);

        [DispId(0x00000213)]
        void SetBC_DataBar_Expanded(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi);

        [DispId(0x00000214)]
        void SetBC_DataBar_Truncated(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext);

        [DispId(0x00000215)]
        void SetBC_DataBar_Stacked(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi);

        /// <summary>
        /// textalign is a free string that Printer inserts as textalign=&lt;value&gt;.
        /// </summary>
        [DispId(0x00000216)]
        void SetBC_JapanPost(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, string textalign);

        [DispId(0x00000217)]
        void SetBC_OneCode(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext);

        [DispId(0x00000218)]
        void SetBC_PostNet(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext);

        [DispId(0x00000219)]
        void SetBC_RoyalMail(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext);

        [DispId(0x00000220)]
        void SetBC_AusPost(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext);

        [DispId(0x00000221)]
        void SetBC_KIX(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext);

        /// <summary>
        /// ITF14 carries both the integer height shared by every method and a separate float
        /// bcheight, which Printer writes as the /height entry of its dictionary.
        /// </summary>
        [DispId(0x00000222)]
        void SetBC_ITF14(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool showborder, int borderwidth, int borderleft, int borderright, float bcheight, bool inclcheck, bool incltextcheck, int textyoffset);

        /// <summary>
        /// rows and columns are integers written as rows= and columns= options.
        /// </summary>
        [DispId(0x00000223)]
        void SetBC_DataMatrix(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, int rows, int columns);

        /// <summary>
        /// mode is an integer written as the mode= option.
        /// </summary>
        [DispId(0x00000224)]
        void SetBC_MaxiCode(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, int mode);

        /// <summary>
        /// columns is an integer, while color and backgroundcolor are strings written as key=value
        /// options.
        /// </summary>
        [DispId(0x00000225)]
        void SetBC_PDF417(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, int columns, string color, string backgroundcolor);

        [DispId(0x00000226)]
        void SetBC_QRCode(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi);

        /// <summary>
        /// format is a string and layers an integer, written as format= and layers=.
        /// </summary>
        [DispId(0x00000227)]
        void SetBC_AztecCode(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, string format, int layers);

        [DispId(0x00000228)]
        void SetBC_MSI(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool inclcheck);

        [DispId(0x00000229)]
        void SetBC_RationalizedCodebar(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool inclcheck);

        [DispId(0x00000230)]
        void SetBC_Plessey(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext);

        [DispId(0x00000231)]
        void SetBC_Pharmacode(Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext);
    }

}
