/*
 * Renders a barcode to a BMP with Ghostscript and copies the image into a caller-supplied COM
 * IStream. SetBarCodeNAVStream writes a PostScript file made of an embedded resource, the caller's
 * barcode command and an optional grey text overlay from GetDemoPSString, rasterizes it into a
 * temporary BMP through GhostScriptAPI.RunPS, then re-encodes the image and writes it to the
 * stream in 45000-byte chunks.
 */
using System;
using System.Runtime.InteropServices;

namespace ZENMETEC.BarCodePrinter.GhostScript
{
	[ComVisible(false)]
	public class PSEngine
		{
        private IntPtr rwBytes = IntPtr.Zero;

        /// <summary>
        /// It is seeded from the current tick count, so each call returns true or false with
        /// roughly even odds.
        /// </summary>
        private bool IsDemo()
        {
            Random rnd = new Random((int)DateTime.UtcNow.Ticks);
            return rnd.Next(2) == 0 ;
        }
        public string GetDemoPSString(string message)
        {
            // When IsDemo is true the overlay is empty, so the text is left out on about half the
            // calls.
            if (this.IsDemo()) return "";

            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            sb.AppendLine("/Times-Bolt findfont 25 scalefont setfont");
            sb.AppendLine("0.5 0.5 0.5 setrgbcolor");
            sb.AppendLine("0 30 moveto (" + message + ") show");
            sb.AppendLine("/Times-Bolt findfont 10 scalefont setfont");
            sb.AppendLine("0.5 0.5 0.5 setrgbcolor");
            sb.AppendLine("0 10 moveto (" + message + " " + message + ") show");
            sb.AppendLine("/Times-Bolt findfont 10 scalefont setfont");
            sb.AppendLine("0.5 0.5 0.5 setrgbcolor");
            sb.AppendLine("0 60 moveto (" + message + " " + message + ") show");
            return sb.ToString();
        }

        protected void SetBarCodeNAVStream([Out] [MarshalAs(UnmanagedType.AsAny)] object stream, string bccommand, int width, int height, int dpi)
			{
            byte[] result = null;
            string psCode = ZENMETEC.Properties.Resources.BarCodeGeneratorFileContent;

            string strFile = System.IO.Path.GetTempFileName();
            string strFileImage = System.IO.Path.GetTempFileName();

            // The parts go one per line in this order, so the resource text runs before the
            // caller's command, and showpage, which comes last, emits the page after all the
            // drawing.
            string[] ps = { psCode, bccommand, this.GetDemoPSString("ZENMETEC a.s."), "showpage" };

            System.IO.File.WriteAllLines(strFile, ps);

            try
            {             
                try
                {
                    try
                    {
                        // The page size is given in points (1/72 inch) and drawn at dpi, so width
                        // 144 at dpi 300 gives 144 / 72 * 300 = 600 pixels across, saved as a
                        // 256-colour BMP in the second temporary file.
                        string[] args = {"-q", "-dNOPAUSE", "-dSAFER", "-r" + dpi, "-sDEVICE=bmp256", 
                                     "-dDEVICEWIDTHPOINTS=" + width, "-dDEVICEHEIGHTPOINTS=" + height, 
                                     "-dFIXEDMEDIA", "-sOutputFile=" + strFileImage, "-f", strFile};

                        GhostScriptAPI.RunPS(args);
                    }
                    catch (Exception e)
                    {
                        throw e;
                    }
                }
                catch (Exception e)
                {

                    throw e;
                }
                finally
                {
                    // This runs whether or not Ghostscript threw, and the image bytes are read
                    // before both temporary files are deleted.
                    result = System.IO.File.ReadAllBytes(strFileImage);
                    System.IO.File.Delete(strFile);
                    System.IO.File.Delete(strFileImage);
                }

                // BMP image
                System.IO.MemoryStream ms = new System.IO.MemoryStream(result);
                // The Ghostscript BMP is decoded and saved again as BMP below, so the stream gets
                // the bytes System.Drawing produces.
                System.Drawing.Image barcodeImage = System.Drawing.Image.FromStream(ms);
    
                try
                {
                    // byte[] to stream
                    System.Runtime.InteropServices.ComTypes.IStream comStream = stream as System.Runtime.InteropServices.ComTypes.IStream;

                    // These four unmanaged bytes receive the written-byte count from each
                    // IStream.Write call.
                    rwBytes = Marshal.AllocHGlobal(4);
                    byte[] buffer = new byte[45000];
                    System.IO.MemoryStream bmpStream = new System.IO.MemoryStream();
                    barcodeImage.Save(bmpStream, System.Drawing.Imaging.ImageFormat.Bmp);
                    bmpStream.Position = 0;
                    int chunkSize = 45000;
                    int bytesRead = 0;
                    // A 100000-byte image goes out as writes of 45000, 45000 and 10000 bytes and
                    // then one of zero, after which the loop ends.
                    do
                    {
                        bytesRead = bmpStream.Read(buffer, 0, chunkSize);
                        Marshal.WriteInt32(rwBytes, bytesRead);
                        comStream.Write(buffer, bytesRead, rwBytes);
                    } while (bytesRead > 0);
                    bmpStream.Close();
                    bmpStream.Dispose();
                    Marshal.FreeHGlobal(rwBytes);

                    // A managed stream is rewound for its caller; a COM IStream keeps its position.
                    if (comStream is System.IO.Stream managedStream)
                        managedStream.Position = 0;
                }
                catch
                {
                    // The caller's stream holds no complete image, so the error goes on to it.
                    throw;
                }
            }
            catch (Exception e)
            {
                // The message of the new exception is the full text of the original, stack trace
                // included.
                throw new Exception(e.ToString());
            }
        }
    }
}
