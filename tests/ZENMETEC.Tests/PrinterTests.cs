/*
 * Tests drive Printer's barcode methods into in-memory streams, read the bytes back as a bitmap,
 * and check its size and content. Render supplies the stream and decodes the image, Band crops a
 * strip measured in points from the bottom edge, and Decode or Pixels then reads that strip. Pixel
 * sizes are points times dpi over 72.
 */
using System;
using System.Drawing;
using System.Linq;
using Xunit;
using ZENMETEC.BarCodePrinter;
using ZENMETEC.Example;
using ZXing;
using ZXing.Common;

namespace ZENMETEC.Tests
{
    public class PrinterTests
    {
        /// <summary>
        /// Renders through Printer into a caller's stream and returns the decoded image.
        /// </summary>
        static Bitmap Render(Action<Printer, ComMemoryStream> call)
        {
            var stream = new ComMemoryStream();
            call(new Printer(), stream);
            return new Bitmap(new System.IO.MemoryStream(stream.ToArray()));
        }

        /// <summary>
        /// The rows between two heights in points above the page's lower edge, where the trial
        /// watermark (text at 10, 30 and 60 points) never reaches.
        /// </summary>
        static Bitmap Band(Bitmap image, int dpi, int fromPt, int toPt)
        {
            // For EAN13 at 288 dpi with 400 rows, 70–80 pt gives top 80 and bottom 120, a 40-row
            // strip.
            int top = image.Height - toPt * dpi / 72, bottom = image.Height - fromPt * dpi / 72;
            var band = new Bitmap(image.Width, bottom - top);
            using (var g = Graphics.FromImage(band))
                g.DrawImage(image, new Rectangle(0, 0, band.Width, band.Height), new Rectangle(0, top, band.Width, band.Height), GraphicsUnit.Pixel);
            return band;
        }

        static string Decode(Bitmap bitmap, BarcodeFormat format)
        {
            // Allowing only one format keeps ZXing from matching another symbology. Decode returns
            // null when nothing is found.
            var reader = new BarcodeReader { Options = new DecodingOptions { TryHarder = true, PossibleFormats = new[] { format } } };
            return reader.Decode(bitmap)?.Text;
        }

        /// <summary>
        /// Reads row by row, writing '1' where red is below 64, so two strips compare equal only if
        /// their dark pixels match.
        /// </summary>
        static string Pixels(Bitmap b) => string.Concat(Enumerable.Range(0, b.Width * b.Height).Select(i => b.GetPixel(i % b.Width, i / b.Width).R < 64 ? '1' : '0'));

        [Fact]
        public void EAN13_WritesTheBarcodeOfTheValueAtTheRequestedSizeAndDpi()
        {
            var image = Render((p, s) => p.SetBC_EAN13(s, "590123412345", 10, 10, 200, 100, 288, true, false));

            // 200 by 100 points at 4 pixels per point.
            Assert.Equal(new Size(800, 400), image.Size);
            // The twelve digits come back with check digit 7 appended.
            Assert.Equal("5901234123457", Decode(Band(image, 288, 70, 80), BarcodeFormat.EAN_13));
        }

        [Fact]
        public void Code128_WritesTheBarcodeOfTheValue()
        {
            var image = Render((p, s) => p.SetBC_Code128(s, "SHOP-42", 10, 10, 300, 100, 288, true, "", "center"));

            Assert.Equal(new Size(1200, 400), image.Size);
            Assert.Equal("SHOP-42", Decode(Band(image, 288, 70, 80), BarcodeFormat.CODE_128));
        }

        [Fact]
        public void RoyalMail_EncodesTheCallersValue()
        {
            // At 144 dpi the 80-row image cropped at 18–22 pt keeps rows 36 to 44.
            Func<string, string> ascenders = value => Pixels(Band(Render((p, s) => p.SetBC_RoyalMail(s, value, 10, 10, 200, 40, 144, false)), 144, 18, 22));

            var second = ascenders("SN34RD1A");
            Assert.Contains('1', second);
            // Different values must differ, and a repeated value must match exactly.
            Assert.NotEqual(ascenders("LE28HS9Z"), second);
            Assert.Equal(second, ascenders("SN34RD1A"));
        }

        [Fact]
        public void NavStream_OverACallersBuffer_HoldsTheImageByteForByte()
        {
            var buffer = new System.IO.MemoryStream();

            new Printer().SetBC_EAN13(new NavStream(buffer), "590123412345", 10, 10, 200, 100, 288, true, false);

            Assert.Equal("5901234123457", Decode(Band(new Bitmap(new System.IO.MemoryStream(buffer.ToArray())), 288, 70, 80), BarcodeFormat.EAN_13));
        }

        [Fact]
        public void AValueTheSymbologyRefusesEndsInTheEnginesException()
        {
            var stream = new ComMemoryStream();

            var error = Assert.Throws<Exception>(() => new Printer().SetBC_EAN13(stream, "NOT-DIGITS", 10, 10, 200, 100, 72, true, false));

            // Nothing was written before the failure.
            Assert.Equal(0, stream.Length);
            // Assert.Throws needs exactly Exception. The ArgumentException appears only in its
            // message.
            Assert.Contains("ArgumentException", error.Message);
            // A plain MemoryStream also ends in Exception, even with a valid value.
            Assert.Throws<Exception>(() => new Printer().SetBC_EAN13(new System.IO.MemoryStream(), "590123412345", 10, 10, 200, 100, 72, true, false));
        }
    }
}
