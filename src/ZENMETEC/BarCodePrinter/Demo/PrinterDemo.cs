/*
 * Builds demo output: a PostScript snippet that draws a message in white, and a bitmap decoded
 * from a stream on which, for a random half of calls, a stretched logo is painted. Both helpers
 * are static and share no state.
 */
using System;
using System.Text;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace ZENMETEC.BarCodePrinter.Demo
{
    [ComVisible(false)]
    public static class PrinterDemo
    {
        /// <summary>
        /// Seeds a new Random from the tick count truncated to int and draws Next(2), which is 0 or
        /// 1, so about half the calls return true.
        /// </summary>
        private static bool IsDemo()
        {
            Random rnd = new Random((int)DateTime.UtcNow.Ticks);
            return (rnd.Next(2) == 0);
        }

        private static string EscapePSString(string s)
        {
            if (s == null) return s;
            return s.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)");
        }

        public static string GetDemoPSString(string message)
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine("/Times-Bolt findfont 30 scalefont setfont");
            sb.AppendLine("1 1 1 setrgbcolor");
            sb.AppendLine("0 30 moveto (" + EscapePSString(message) + ") show");
            return sb.ToString();
        }

        public static Image GetDemoImage(Stream stream)
        {
            Bitmap bm = new Bitmap(stream);
            try
            {
                if (IsDemo())
                {
                    // Add logotype to make image non-commercial

                    Bitmap logo = new Bitmap(Properties.Resources.Zenmetec);
                    // The ratios map each image pixel to a logo pixel, so the logo stretches over
                    // the whole image. A 200-pixel-wide image with a 100-pixel logo gives scaleX
                    // 0.5, so x 50 reads logo column 25.
                    float scaleX = (float)logo.Width / (float)bm.Width;
                    float scaleY = (float)logo.Height / (float)bm.Height;
                    for (int y = 1; y < bm.Height - 1; y++)
                        for (int x = 1; x < bm.Width - 1; x++)
                        {
                            int tx = (int)((float)x * scaleX);
                            int ty = (int)((float)y * scaleY);
                            // Logo pixels whose ARGB is -1 (opaque white) are not copied, so the
                            // image shows through there. The loops leave the outermost row and
                            // column on each side unchanged.
                            if ((tx <= logo.Width && ty <= logo.Height) && (logo.GetPixel(tx, ty).ToArgb() != -1))
                                bm.SetPixel(x, y, logo.GetPixel(tx, ty));
                            else
                                bm.SetPixel(x, y, bm.GetPixel(x, y));
                        }
                }
            }
            catch (Exception) { bm = new Bitmap(stream); }

            return bm;
        }
    }
}
