/*
 * Turns on-screen label layouts into one ZPL print job string. The constructor captures the
 * margin, top offset, speed and darkness commands from UserSettings.Instance, and SetZplLabelSize
 * must be called before GenerateZPLCode to set the label width and the horizontal step between
 * labels. GenerateZPLCode then walks labelList, where each BindingList is one label: visible text
 * labels become font, field block and field data commands, and barcode controls become barcode
 * commands. Each label is shifted one step right of the previous, and screen positions and sizes
 * are doubled to get printer dots.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

namespace BarcodePrinter
{
    public class ZPLBuilder
    {
        #region Fields
        /// <summary>
        /// Starts with the ^XA format start and is appended to by GenerateZPLCode, so a second call
        /// adds another header and set of labels after the first ^XZ.
        /// </summary>
        private string zplCompleteCode;
        private string leftMargin;
        private string topMargin;
        private string printSpeed;
        private string printDarkness;
        /// <summary>
        /// Dot offset from one label to the next, set by SetZplLabelSize; it stays zero until that
        /// call, which puts every label at the same X.
        /// </summary>
        private int incRight;
        private int labelWidth;
        private int labelHeight;

        private List<string> zplCodeList;

        #endregion Fields

        #region Property
        /// <summary>
        /// Each entry holds the controls of one label, laid out left to right in list order.
        /// </summary>
        public List<BindingList<Control>> labelList { get; set; }
        #endregion Property

        #region Initialization
        public ZPLBuilder ()
	    {
            this.zplCompleteCode = "^XA \n";
            // Settings are read once here, so later changes to UserSettings take effect only in a
            // new builder.
            this.leftMargin = "^LS" + UserSettings.Instance.LeftMargin.ToString();
            this.topMargin = "^LT" + UserSettings.Instance.TopMargin.ToString();
            this.printSpeed = "^PR" + UserSettings.Instance.PrintSpeed.ToString();
            this.printDarkness = "~SD" + UserSettings.Instance.PrintDarkness;
            this.labelList = new List<BindingList<Control>>();
	    }
        #endregion Initialization

        /// <summary>
        /// Sets the ZPL label width
        /// </summary>
        /// <param name="w"></param>
        /// <param name="h"></param>

        public void SetZplLabelSize(int w, int h)
        {
            this.labelWidth = w ;
            this.labelHeight = h;
            // Label width is doubled to dots and MidSpace added as the gap, so width 200 and
            // MidSpace 4 give a step of 404.
            this.incRight = ((labelWidth * 2) + UserSettings.Instance.MidSpace);
        }
        /// <summary>
        /// Generate the label.
        /// </summary>
        /// <returns>Genrated Code</returns>
        public string GenerateZPLCode()
        {
            zplCompleteCode += leftMargin + "\n" + topMargin + "\n" + printSpeed + "\n" + printDarkness;

            // Dot offset of the current label, advanced by incRight after each one.
            int originLeft = 0;
            foreach (var label in labelList)
            {
                string zplBarCode = "";
                foreach (var control in label)
                {
                    if (control.Visible)
                    {
                        //if the control is label
                        if (control is Label)
                        {
                            Label lbl = (Label)control;

                            // Font height in whole dots scales from point size; 10pt gives 32.
                            var textHeight = Math.Round(lbl.Font.Size * 3.2);
                            decimal textLine =1;
                            if (UserSettings.Instance.TextMultiline == true) 
	                        {
                                textHeight = Math.Floor(lbl.Font.Size * 3.1);
                                using (Graphics graphic = lbl.CreateGraphics())
			                    {
                                    SizeF fontSize = graphic.MeasureString(lbl.Text, lbl.Font, lbl.Width);
			                        // Line count for the field block is the measured wrapped
			                        // height over twice the whole point size, rounded up; 10pt
			                        // text measuring 45.3 high gives 46 / 20 = 2.3, so 3 lines.
			                        textLine = Math.Ceiling((decimal)Math.Ceiling(fontSize.Height)/(decimal)((int)lbl.Font.Size*2));
			                    }
	                        }
                            zplBarCode += "^CF0," + textHeight + "," + textHeight + " \n";
                            // The field block width is the control width in dots, the 0 is extra
                            // line spacing and the last parameter is the justification letter.
                            zplBarCode += "^FB" + (control.Width * 2) + "," + textLine + ",0," + GetContentAlignment(lbl.TextAlign) + "\n";
                            // Y is doubled plus an 8-dot offset; X comes from GetFieldOriginX
                            // shifted by this label's offset.
                            zplBarCode += "^FO" + (GetFieldOriginX(lbl) + originLeft) + "," + ((lbl.Location.Y * 2) + 8) + " \n";

                            string specialChars = "~^";
                            string text = lbl.Text;
                            // ~ and ^ are ZPL command prefixes, so field text containing them is
                            // sent with ^FH as _ followed by hex bytes; the on-screen text stays.
                            if (text.IndexOfAny(specialChars.ToCharArray()) != -1)
                            {
                                zplBarCode += "^FH";
                                foreach (char ch in specialChars)
                                {
                                    text = text.Replace(ch.ToString(), GetHexEquivalent(ch.ToString()));
                                }  
                            }

                            zplBarCode += "^FD" + text + "^FS \n";
                        }
                        //if the control is barcode
                        else if (control is Cobainsoft.Windows.Forms.BarcodeControl)
                        {
                            Cobainsoft.Windows.Forms.BarcodeControl barcode = (Cobainsoft.Windows.Forms.BarcodeControl)control;
                            var zplBarcodeType = GetZplBarcodeType(barcode.BarcodeType);
                            // The module width is chosen from the on-screen barcode width.
                            zplBarCode += "^BY" + GetBarcodeWidth(barcode.Width) + " \n";

                            // The second table entry is a per-type X nudge in dots; Code 128 at X
                            // 10 on the second label, with a step of 404, starts at 20 + 17 + 404
                            // = 441.
                            double xReference = (barcode.Location.X * 2) + Convert.ToInt32(zplBarcodeType[1]) + originLeft;
                            double yReference = (barcode.Location.Y * 2) + 24;
                            zplBarCode += "^FO" + xReference + "," + yReference + "\n";
                            // The third entry is inserted before the height, giving the extra
                            // parameter Code 39's command takes.
                            zplBarCode += zplBarcodeType[0] + "N," + zplBarcodeType[2] + (barcode.Height + 10) + ",Y,N \n";
                            // The fourth entry prefixes the data with a Code 128 subset code,
                            // selecting subset C or B.
                            // ~ and ^ in the data are sent with ^FH as hex bytes, as in label text.
                            string data = barcode.Data.ToString();
                            if (data.IndexOfAny("~^".ToCharArray()) != -1)
                                zplBarCode += "^FH";
                            zplBarCode += "^FD" + zplBarcodeType[3] + data.Replace("~", GetHexEquivalent("~")).Replace("^", GetHexEquivalent("^")) + "^FS \n\n";
                        }
                    }
                }

                // Each label's fields follow the previous label's, and the next label starts one
                // step further right.
                zplCompleteCode += "\n" + zplBarCode;
                originLeft += incRight;
            }

            // ^XZ closes the single format that holds all labels.
            zplCompleteCode += "\n ^XZ";
            return zplCompleteCode;
        }

        /// <summary>
        /// Gets the field origin X value.
        /// </summary>
        /// <param name="label"></param>
        /// <returns></returns>
        private int GetFieldOriginX(Label label)
        {
            // Left-aligned text starts 5 dots inside its control and centred text at the control's
            // X, since the field block centres it within its width; any other alignment ignores
            // the control's X and aligns against the label width, so label width 200 and control
            // width 80 give X 240.
            switch (label.TextAlign)
            {
                case ContentAlignment.TopLeft:
                    return ((label.Location.X * 2) + 5);
                case ContentAlignment.TopCenter:
                    return (label.Location.X * 2);
                default:
                    return (((labelWidth - label.Width))*2);
            }
        }

        /// <summary>
        /// Gets the text alignment.
        /// </summary>
        /// <param name="alignment"></param>
        /// <returns></returns>
        private string GetContentAlignment(ContentAlignment alignment)
        {
            // Only top-left and top-centre are told apart; every other alignment gives right
            // justification.
            switch (alignment)
            {
                case ContentAlignment.TopLeft:
                    return "L";
                case ContentAlignment.TopCenter:
                    return "C";
                default:
                    return "R";
            }
            
        }

        /// <summary>
        /// Gets the ZPL barcode type.
        /// </summary>
        /// <param name="barcodeType"></param>
        private List<string>  GetZplBarcodeType(Cobainsoft.Windows.Forms.BarcodeType barcodeType)
        {
            // Returns four entries: the ZPL barcode command, an X offset in dots, text inserted
            // before the height, and a prefix for the field data. Types not listed fall back to
            // Code 128 with the subset C prefix.
            var zplBarcodeType = new List<string>() ;
            switch (barcodeType)
            {
                case Cobainsoft.Windows.Forms.BarcodeType.EAN13:
                     zplBarcodeType.Add("^BE");
                     zplBarcodeType.Add("25");
                     zplBarcodeType.Add("");
                     zplBarcodeType.Add("");
                    break;
                case Cobainsoft.Windows.Forms.BarcodeType.UPC_E:
                    zplBarcodeType.Add("^B9");
                    zplBarcodeType.Add("25");
                    zplBarcodeType.Add("");
                    zplBarcodeType.Add("");
                    break;
                case Cobainsoft.Windows.Forms.BarcodeType.CODE39:
                    zplBarcodeType.Add("^B3");
                    zplBarcodeType.Add("8");
                    zplBarcodeType.Add("N,");
                    zplBarcodeType.Add("");
                    break;
                case Cobainsoft.Windows.Forms.BarcodeType.CODE128C:
                    zplBarcodeType.Add("^BC");
                    zplBarcodeType.Add("17");
                    zplBarcodeType.Add("");
                    zplBarcodeType.Add(">;");
                    break;
                case Cobainsoft.Windows.Forms.BarcodeType.CODE128B:
                    zplBarcodeType.Add("^BC");
                    zplBarcodeType.Add("17");
                    zplBarcodeType.Add("");
                    zplBarcodeType.Add(">:");
                    break;
                case Cobainsoft.Windows.Forms.BarcodeType.INTERLEAVED25:
                    zplBarcodeType.Add("^B2");
                    zplBarcodeType.Add("2");
                    zplBarcodeType.Add("");
                    zplBarcodeType.Add("");
                    break;
                default:
                    zplBarcodeType.Add("^BC");
                    zplBarcodeType.Add("17");
                    zplBarcodeType.Add("");
                    zplBarcodeType.Add(">;");
                    break;
            }
            return zplBarcodeType;
        }

        /// <summary>
        /// Gets the ZPL barcode width.
        /// </summary>
        /// <param name="size"></param>
        /// <returns></returns>
        public int  GetBarcodeWidth(int size)
        {
            // Up to 79 gives 1, 80-225 gives 2, 226-338 gives 4 and anything wider 5; a 150-wide
            // control prints with module width 2.
            if (size <= 79)
            {
                return 1;
            } else if (size > 79 && size <= 225)
            {
                return 2;
            }else if (size > 225 && size <= 338) {
                return 4;
            }
            return 5;
        }


        /// <summary>
        /// Encodes the UTF-8 bytes as hex after a single underscore, so "~" becomes _7E for ^FH;
        /// with only one underscore it suits one single-byte character, which is what its callers
        /// pass.
        /// </summary>
        public string GetHexEquivalent(string text) {
            string hexEquivalent = BitConverter.ToString(Encoding.UTF8.GetBytes(text));
            hexEquivalent = "_" + hexEquivalent.Replace("-", "");
            return hexEquivalent;
        }
    }
}
