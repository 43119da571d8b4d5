// Example caller of the ZENMETEC library: renders one barcode to a BMP file.
// Usage: mono ZENMETEC.Example.exe <ean13|ean8|upca|code128|code39|qrcode> <value> <out.bmp> [dpi]
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using ZENMETEC.BarCodePrinter;

namespace ZENMETEC.Example
{
    /// <summary>
    /// The caller's part: a binary-safe IStream that Printer writes the BMP into.
    /// </summary>
    public class ComMemoryStream : MemoryStream, IStream
    {
        /// <summary>
        /// Reads up to cb bytes from the current position. The count actually read (smaller near
        /// the end, 0 at the end) goes back through pcbRead, a pointer that COM callers may leave
        /// null.
        /// </summary>
        void IStream.Read(byte[] pv, int cb, IntPtr pcbRead)
        {
            int n = Read(pv, 0, cb);
            if (pcbRead != IntPtr.Zero) Marshal.WriteInt32(pcbRead, n);
        }

        void IStream.Write(byte[] pv, int cb, IntPtr pcbWritten)
        {
            Write(pv, 0, cb);
            // MemoryStream.Write either takes all cb bytes, growing the buffer as needed, or
            // throws, so cb is reported as written.
            if (pcbWritten != IntPtr.Zero) Marshal.WriteInt32(pcbWritten, cb);
        }

        void IStream.Seek(long dlibMove, int dwOrigin, IntPtr plibNewPosition)
        {
            // The cast holds because the COM seek origins (set, current and end) have the same
            // values 0, 1 and 2 as SeekOrigin. The new position goes back through the optional
            // pointer.
            long p = Seek(dlibMove, (SeekOrigin)dwOrigin);
            if (plibNewPosition != IntPtr.Zero) Marshal.WriteInt64(plibNewPosition, p);
        }

        void IStream.SetSize(long libNewSize) { SetLength(libNewSize); }
        /// <summary>
        /// Only the length and type 2, a stream, are filled in; every other field keeps its
        /// default.
        /// </summary>
        void IStream.Stat(out System.Runtime.InteropServices.ComTypes.STATSTG pstatstg, int grfStatFlag) { pstatstg = new System.Runtime.InteropServices.ComTypes.STATSTG { cbSize = Length, type = 2 }; }
        void IStream.Clone(out IStream ppstm) { throw new NotSupportedException(); }
        /// <summary>
        /// An in-memory buffer has nothing to commit, so Commit, the region locks and Revert do
        /// nothing.
        /// </summary>
        void IStream.Commit(int grfCommitFlags) { }
        void IStream.CopyTo(IStream pstm, long cb, IntPtr pcbRead, IntPtr pcbWritten) { throw new NotSupportedException(); }
        void IStream.LockRegion(long libOffset, long cb, int dwLockType) { }
        void IStream.Revert() { }
        void IStream.UnlockRegion(long libOffset, long cb, int dwLockType) { }
    }

    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length < 3)
            {
                Console.Error.WriteLine("usage: ZENMETEC.Example <ean13|ean8|upca|code128|code39|qrcode> <value> <out.bmp> [dpi]");
                // Exit code 2 marks a usage error, as it does for an unknown symbology below; 0
                // marks success.
                return 2;
            }
            // The optional fourth argument sets the dpi, which is 150 when absent. A value that is
            // not numeric makes int.Parse throw.
            int dpi = args.Length > 3 ? int.Parse(args[3]) : 150;
            var printer = new Printer();
            var stream = new ComMemoryStream();
            // Page size in points; the barcode is drawn 10 points in from the lower left corner.
            switch (args[0].ToLowerInvariant())
            {
                case "ean13": printer.SetBC_EAN13(stream, args[1], 10, 10, 200, 100, dpi, true, false); break;
                case "ean8": printer.SetBC_EAN8(stream, args[1], 10, 10, 150, 100, dpi, true, false); break;
                case "upca": printer.SetBC_UPC_A(stream, args[1], 10, 10, 200, 100, dpi, true); break;
                case "code128": printer.SetBC_Code128(stream, args[1], 10, 10, 300, 100, dpi, true, "", "center"); break;
                case "code39": printer.SetBC_Code39(stream, args[1], 10, 10, 400, 100, dpi, true, false); break;
                case "qrcode": printer.SetBC_QRCode(stream, args[1], 10, 10, 100, 100, dpi); break;
                default: Console.Error.WriteLine("unknown symbology: " + args[0]); return 2;
            }
            // ToArray copies the whole buffer whatever position Printer left the stream at, so the
            // file gets every byte written.
            File.WriteAllBytes(args[2], stream.ToArray());
            Console.WriteLine(args[2] + ": " + stream.Length + " bytes");
            return 0;
        }
    }
}
