// Stand-in for Cobainsoft's BarcodeControl, a commercial barcode control that can't be had here: a
// Control with the members the program uses, drawing the barcode of Data with its text through ZXing.Net.
using System;
using System.Drawing;
using System.Windows.Forms;
using ZXing;
using ZXing.Common;

namespace Cobainsoft.Windows.Forms
{
    /// <summary>
    /// The symbologies the program names; EAN13, CODE128B and CODE128C keep the numbers of the
    /// program's own BarcodeTypes, which are cast to this enum.
    /// </summary>
    public enum BarcodeType
    {
        EAN13 = 1,
        CODE39 = 2,
        UPC_E = 3,
        INTERLEAVED25 = 4,
        CODE128B = 24,
        CODE128C = 25
    }

    public class BarcodeControl : Control
    {
        private BarcodeType barcodeType = BarcodeType.CODE128C;
        private string data = "";

        public BarcodeControl()
        {
            // No double buffer: under Mono a double-buffered control shows nothing once it is resized (zoom).
            SetStyle(ControlStyles.ResizeRedraw, true);
            BackColor = Color.White;
        }

        public BarcodeType BarcodeType
        {
            get { return barcodeType; }
            set { barcodeType = value; Invalidate(); }
        }

        public string Data
        {
            get { return data; }
            set { data = value ?? ""; Invalidate(); }
        }

        private static BarcodeFormat Format(BarcodeType type)
        {
            switch (type)
            {
                case BarcodeType.EAN13: return BarcodeFormat.EAN_13;
                case BarcodeType.CODE39: return BarcodeFormat.CODE_39;
                case BarcodeType.UPC_E: return BarcodeFormat.UPC_E;
                case BarcodeType.INTERLEAVED25: return BarcodeFormat.ITF;
                default: return BarcodeFormat.CODE_128;
            }
        }

        /// <summary>
        /// Data the symbology refuses is drawn as its text alone.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (Width < 1 || Height < 1 || Data.Length == 0)
                return;
            try
            {
                var writer = new BarcodeWriter
                {
                    Format = Format(BarcodeType),
                    Options = new EncodingOptions { Width = Width, Height = Height, Margin = 0 }
                };
                using (Bitmap image = writer.Write(Data))
                    e.Graphics.DrawImage(image, 0, 0, Width, Height);
            }
            catch (ArgumentException)
            {
                TextRenderer.DrawText(e.Graphics, Data, Font, ClientRectangle, ForeColor);
            }
        }
    }
}
