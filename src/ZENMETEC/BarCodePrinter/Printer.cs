/*
 * Turns each COM call into one PostScript line that draws a barcode, then passes that line with
 * the caller's stream, width, height and dpi to the inherited SetBarCodeNAVStream. Every encoder
 * method copies a constant template and replaces %x and %y with the offsets for a leading moveto.
 * It then inserts the escaped value in parentheses and substitutes its options; the line ends with
 * the name of a PostScript procedure. Options take one of two forms: a space-separated string in
 * parentheses, where a false flag becomes an empty word, or a << >> dictionary, where flags become
 * lower-case true or false. The class declares no fields, so calls do not affect each other here.
 */
using System;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace ZENMETEC.BarCodePrinter
{
    /// <summary>
    /// No class interface is generated (ClassInterfaceType.None), so COM clients reach these
    /// methods through IPrinter and its DispIds. ProgId BarCodePrinter and the Guid identify the
    /// class for creation, and EPrinter is declared as its event source interface.
    /// </summary>
    [Guid("67E4DB60-2210-4685-BA8E-66101DF2B762"), ClassInterface(ClassInterfaceType.None), ComVisible(true), ComSourceInterfaces(typeof(EPrinter))]
    [ProgId("BarCodePrinter")]
    public class Printer : GhostScript.PSEngine, IPrinter
    {
        /// <summary>
        /// Flag helpers for the space-separated option strings: true gives the keyword and false an
        /// empty string, so the separating space remains. incltext false with guardwhitespace true
        /// yields ( guardwhitespace).
        /// </summary>
        private string GetIncludeTextString(bool incltext) { if (incltext) return "includetext"; else return ""; }
        private string GetIncludeCheckString(bool inclcheck) { if (inclcheck) return "includecheck"; else return ""; }

        private string GetGuardWhitespaceString(bool guardwhitespace) { if (guardwhitespace) return "guardwhitespace"; else return ""; }

        /// <summary>
        /// Doubling backslashes must come before escaping parentheses, or the backslashes just
        /// added would be doubled too; a(b\c) becomes a\(b\\c\). A null input is returned as null,
        /// and String.Replace with a null replacement deletes the placeholder, so a null argument
        /// yields empty parentheses.
        /// </summary>
        private static string EscapePSString(string s)
        {
            if (s == null) return s;
            return s.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)");
        }

        /// <summary>
        /// For offsetx 10, offsety 20, value 1234567, incltext true and guardwhitespace false, the
        /// method sends 10 20 moveto (1234567) (includetext ) ean8. The [Out, AsAny] stream object
        /// is passed on to the base class as received.
        /// </summary>
        public void SetBC_EAN8([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool guardwhitespace)
        {
            const string LINE = "%x %y moveto (%value) (%includetext %guardwhitespace) ean8";
            // String.Clone returns this same instance rather than a copy. That is enough, because
            // every Replace returns a new string and the constant itself is never altered.
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            // Escaping keeps parentheses in the value from ending the PostScript string early:
            // A(1) is written as (A\(1\)).
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%includetext", GetIncludeTextString(incltext));
            l = l.Replace("%guardwhitespace", GetGuardWhitespaceString(guardwhitespace));
            // The finished line, with stream, width, height and dpi, goes to the inherited
            // SetBarCodeNAVStream; every encoder method in this class ends with this call.
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Same template as EAN8 but ending in ean13; with both flags true the options read
        /// (includetext guardwhitespace).
        /// </summary>
        public void SetBC_EAN13([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool guardwhitespace)
        {
            const string LINE = "%x %y moveto (%value) (%includetext %guardwhitespace) ean13";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%includetext", GetIncludeTextString(incltext));
            l = l.Replace("%guardwhitespace", GetGuardWhitespaceString(guardwhitespace));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// UPC-A takes only the text flag, so with incltext false the option string is empty: ().
        /// </summary>
        public void SetBC_UPC_A([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext)
        {
            const string LINE = "%x %y moveto (%value) (%includetext) upca";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%includetext", GetIncludeTextString(incltext));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Identical to UPC-A except that the line ends with upce.
        /// </summary>
        public void SetBC_UPC_E([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext)
        {
            const string LINE = "%x %y moveto (%value) (%includetext) upce";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%includetext", GetIncludeTextString(incltext));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// The template lists %includecheck before %includetext, while the replacements run the
        /// other way round. Because neither placeholder contains the other, the order does not
        /// matter. Both flags false give ( ), and both true give (includecheck includetext).
        /// </summary>
        public void SetBC_Interleaved2of5([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool includecheck)
        {
            const string LINE = "%x %y moveto (%value) (%includecheck %includetext) interleaved2of5";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%includetext", GetIncludeTextString(incltext));
            l = l.Replace("%includecheck", GetIncludeCheckString(includecheck));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Same option handling as Interleaved2of5, ending in code2of5.
        /// </summary>
        public void SetBC_Code2of5([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool includecheck)
        {
            const string LINE = "%x %y moveto (%value) (%includecheck %includetext) code2of5";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%includetext", GetIncludeTextString(incltext));
            l = l.Replace("%includecheck", GetIncludeCheckString(includecheck));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Unlike the flag-string methods, Code 11 passes a PostScript dictionary between &lt;&lt;
        /// and &gt;&gt;. Each option is a key followed by a value, and colours are given as strings
        /// inside parentheses.
        /// </summary>
        public void SetBC_Code11([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool includecheck, string barcolor, int textyoffset, string textcolor, string backgroundcolor, bool showborder, string bordercolor)
        {
            const string LINE = "%x %y moveto (%value) << /includetext %includetext /includecheck %includecheck /barcolor (%barcolor) /textyoffset %textyoffset /textcolor (%textcolor) /backgroundcolor (%backgroundcolor) /showborder %showborder /bordercolor (%bordercolor) >> code11";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            // bool.ToString gives True or False; lower-casing turns them into the PostScript
            // literals true and false that the dictionary values need.
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%includetext", incltext.ToString().ToLower());
            l = l.Replace("%includecheck", includecheck.ToString().ToLower());
            // %textyoffset is replaced before %textcolor. The two share the %text prefix but
            // neither contains the other, so each substitution hits only its own placeholder. Each
            // colour string is escaped like the value.
            l = l.Replace("%barcolor", EscapePSString(barcolor)); l = l.Replace("%textyoffset", textyoffset.ToString()); l = l.Replace("%textcolor", EscapePSString(textcolor));
            l = l.Replace("%backgroundcolor", EscapePSString(backgroundcolor)); l = l.Replace("%showborder", showborder.ToString().ToLower());
            l = l.Replace("%bordercolor", EscapePSString(bordercolor));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Flag-string options with check and text flags, ending in code39.
        /// </summary>
        public void SetBC_Code39([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool includecheck)
        {
            const string LINE = "%x %y moveto (%value) (%includecheck %includetext) code39";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%includetext", GetIncludeTextString(incltext));
            l = l.Replace("%includecheck", GetIncludeCheckString(includecheck));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Same as Code39 apart from the code93 procedure name.
        /// </summary>
        public void SetBC_Code93([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool includecheck)
        {
            const string LINE = "%x %y moveto (%value) (%includecheck %includetext) code93";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%includetext", GetIncludeTextString(incltext));
            l = l.Replace("%includecheck", GetIncludeCheckString(includecheck));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Code 128 uses a dictionary: incltext becomes /includetext true or false, alttext fills
        /// /alttext, and the textalign argument fills the /textxalign key, both escaped. For
        /// example, textalign center gives /textxalign (center).
        /// </summary>
        public void SetBC_Code128([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, string alttext, string textalign)
        {
            const string LINE = "%x %y moveto (%value) << /includetext %includetext /alttext (%alttext) /textxalign (%textalign) >> code128";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%includetext", incltext.ToString().ToLower());
            l = l.Replace("%alttext", EscapePSString(alttext)); l = l.Replace("%textalign", EscapePSString(textalign));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Flag-string options with the text flag only, ending in isbn.
        /// </summary>
        public void SetBC_ISBN([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext)
        {
            const string LINE = "%x %y moveto (%value) (%includetext) isbn";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%includetext", GetIncludeTextString(incltext));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// No caller options: the option parentheses are fixed and empty, so only position and
        /// value are substituted before rsslimited.
        /// </summary>
        public void SetBC_DataBar_Limited([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi)
        {
            const string LINE = "%x %y moveto (%value) () rsslimited";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Same shape as DataBar_Limited, ending in rssexpanded.
        /// </summary>
        public void SetBC_DataBar_Expanded([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi)
        {
            const string LINE = "%x %y moveto (%value) () rssexpanded";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Shares the rss14 procedure with DataBar_Stacked and fixes format=truncated. The
        /// placeholder here is %incltext, so incltext false leaves (format=truncated ).
        /// </summary>
        public void SetBC_DataBar_Truncated([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext)
        {
            const string LINE = "%x %y moveto (%value) (format=truncated %incltext) rss14";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%incltext", GetIncludeTextString(incltext));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// rss14 with a fixed format=stacked option and no caller flags.
        /// </summary>
        public void SetBC_DataBar_Stacked([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi)
        {
            const string LINE = "%x %y moveto (%value) (format=stacked) rss14";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// incltext and textalign share one option string; incltext true with textalign center
        /// gives (includetext textalign=center).
        /// </summary>
        public void SetBC_JapanPost([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, string textalign)
        {
            const string LINE = "%x %y moveto (%value) (%incltext textalign=%textalign) japanpost";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%incltext", GetIncludeTextString(incltext));
            l = l.Replace("%textalign", EscapePSString(textalign));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Text-flag-only template ending in onecode.
        /// </summary>
        public void SetBC_OneCode([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext)
        {
            const string LINE = "%x %y moveto (%value) (%incltext) onecode";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%incltext", GetIncludeTextString(incltext));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// As OneCode, with the postnet procedure name.
        /// </summary>
        public void SetBC_PostNet([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext)
        {
            const string LINE = "%x %y moveto (%value) (%incltext) postnet";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%incltext", GetIncludeTextString(incltext));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// As OneCode, with the royalmail procedure name.
        /// </summary>
        public void SetBC_RoyalMail([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext)
        {
            const string LINE = "%x %y moveto (%value) (%incltext) royalmail";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%incltext", GetIncludeTextString(incltext));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// As OneCode, with the auspost procedure name.
        /// </summary>
        public void SetBC_AusPost([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext)
        {
            const string LINE = "%x %y moveto (%value) (%incltext) auspost";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%incltext", GetIncludeTextString(incltext));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// As OneCode, with the kix procedure name.
        /// </summary>
        public void SetBC_KIX([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext)
        {
            const string LINE = "%x %y moveto (%value) (%incltext) kix";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%incltext", GetIncludeTextString(incltext));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Despite the ITF14 name, the line calls interleaved2of5 with a dictionary holding border,
        /// height, check and text entries. Position and value are filled as in every other method.
        /// </summary>
        public void SetBC_ITF14([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool showborder, int borderwidth, int borderleft, int borderright, float bcheight, bool inclcheck, bool incltextcheck, int textyoffset)
        {
            const string LINE = "%x %y moveto (%value) << /showborder %showborder /borderwidth %borderwidth /borderleft %borderleft /borderright %borderright /height %bcheight /includecheck %inclcheck /includetext %incltext /includecheckintext %includechckintext /textyoffset %textyoffset >> interleaved2of5";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            // Placeholder and key names differ here: %incltext fills /includetext, %inclcheck
            // fills /includecheck, and %includechckintext, taken from incltextcheck, fills
            // /includecheckintext. All three are lower-cased booleans.
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%incltext", incltext.ToString().ToLower());
            l = l.Replace("%showborder", showborder.ToString().ToLower()); l = l.Replace("%borderwidth", borderwidth.ToString());
            l = l.Replace("%borderleft", borderleft.ToString()); l = l.Replace("%borderright", borderright.ToString());
            // float.ToString follows the current culture, so under a culture with a decimal comma
            // 0.5 would come out as 0,5. Replacing ',' with '.' keeps the /height value a valid
            // PostScript real such as 0.5.
            l = l.Replace("%bcheight", bcheight.ToString().Replace(',', '.'));
            l = l.Replace("%inclcheck", inclcheck.ToString().ToLower());
            l = l.Replace("%includechckintext", incltextcheck.ToString().ToLower()); l = l.Replace("%textyoffset", textyoffset.ToString());
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// rows and columns are written as plain integers; 10 and 10 give (rows=10 columns=10)
        /// before datamatrix.
        /// </summary>
        public void SetBC_DataMatrix([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, int rows, int columns)
        {
            const string LINE = "%x %y moveto (%value) (rows=%rows columns=%columns) datamatrix";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%rows", rows.ToString());
            l = l.Replace("%columns", columns.ToString());
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// mode is written as an integer next to a fixed parse option; mode 2 gives (mode=2 parse).
        /// </summary>
        public void SetBC_MaxiCode([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, int mode)
        {
            const string LINE = "%x %y moveto (%value) (mode=%mode parse) maxicode";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%mode", mode.ToString());
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// %color is replaced before %backgroundcolor. This order works because in %backgroundcolor
        /// the text color is preceded by d, not %, so the first Replace cannot touch it. columns 3
        /// with colours 000000 and FFFFFF gives (columns=3 color=000000 backgroundcolor=FFFFFF).
        /// </summary>
        public void SetBC_PDF417([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, int columns, string color, string backgroundcolor)
        {
            const string LINE = "%x %y moveto (%value) (columns=%columns color=%color backgroundcolor=%backgroundcolor) pdf417";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%columns", columns.ToString());
            l = l.Replace("%color", EscapePSString(color)); l = l.Replace("%backgroundcolor", EscapePSString(backgroundcolor));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// No options: only position and value are filled before qrcode.
        /// </summary>
        public void SetBC_QRCode([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi)
        {
            const string LINE = "%x %y moveto (%value) () qrcode";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// format is escaped and layers written as an integer; format compact with 2 layers gives
        /// (format=compact layers=2).
        /// </summary>
        public void SetBC_AztecCode([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, string format, int layers)
        {
            const string LINE = "%x %y moveto (%value) (format=%format layers=%layers) azteccode";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%format", EscapePSString(format));
            l = l.Replace("%layers", layers.ToString());
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Check and text flags as in Code39, ending in msi; here the check placeholder is
        /// %inclcheck.
        /// </summary>
        public void SetBC_MSI([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool inclcheck)
        {
            const string LINE = "%x %y moveto (%value) (%inclcheck %incltext) msi";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%incltext", GetIncludeTextString(incltext));
            l = l.Replace("%inclcheck", GetIncludeCheckString(inclcheck));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Same flags as MSI; the procedure name at the end is rationalizedCodabar.
        /// </summary>
        public void SetBC_RationalizedCodebar([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext, bool inclcheck)
        {
            const string LINE = "%x %y moveto (%value) (%inclcheck %incltext) rationalizedCodabar";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%incltext", GetIncludeTextString(incltext));
            l = l.Replace("%inclcheck", GetIncludeCheckString(inclcheck));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Text-flag-only template ending in plessey.
        /// </summary>
        public void SetBC_Plessey([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext)
        {
            const string LINE = "%x %y moveto (%value) (%incltext) plessey";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%incltext", GetIncludeTextString(incltext));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }

        /// <summary>
        /// Text-flag-only template ending in pharmacode, the last of the encoder methods.
        /// </summary>
        public void SetBC_Pharmacode([Out, MarshalAs(UnmanagedType.AsAny)] Object stream, string value, int offsetx, int offsety, int width, int height, int dpi, bool incltext)
        {
            const string LINE = "%x %y moveto (%value) (%incltext) pharmacode";
            string l = (string)LINE.Clone();
            l = l.Replace("%x", offsetx.ToString()); l = l.Replace("%y", offsety.ToString());
            l = l.Replace("%value", EscapePSString(value)); l = l.Replace("%incltext", GetIncludeTextString(incltext));
            base.SetBarCodeNAVStream(stream, l, width, height, dpi);
        }
    }
}
