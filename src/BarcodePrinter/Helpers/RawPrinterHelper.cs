/*
 * Writes a byte payload to a named Windows printer through the winspool API as one document with
 * one page, in the order open, start document, start page, write, end page, end document, close.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace BarcodePrinter.Helpers
{
    /// <summary>
    /// Sends raw printer language (ZPL) straight to a printer through the Windows spooler.
    /// </summary>
    public static class RawPrinterHelper
    {
        /// <summary>
        /// Matches the DOC_INFO_1 structure that StartDocPrinter reads at level 1; a null
        /// pOutputFile sends the job to the printer.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
        private class DOCINFOA
        {
            [MarshalAs(UnmanagedType.LPStr)] public string pDocName;
            [MarshalAs(UnmanagedType.LPStr)] public string pOutputFile;
            [MarshalAs(UnmanagedType.LPStr)] public string pDataType;
        }

        /// <summary>
        /// The A entry points take ANSI strings, which CharSet.Ansi marshals the printer name and
        /// document fields to.
        /// </summary>
        [DllImport("winspool.drv", EntryPoint = "OpenPrinterA", CharSet = CharSet.Ansi, SetLastError = true)]
        private static extern bool OpenPrinter(string printerName, out IntPtr printer, IntPtr defaults);

        [DllImport("winspool.drv", EntryPoint = "ClosePrinter", SetLastError = true)]
        private static extern bool ClosePrinter(IntPtr printer);

        [DllImport("winspool.drv", EntryPoint = "StartDocPrinterA", CharSet = CharSet.Ansi, SetLastError = true)]
        private static extern bool StartDocPrinter(IntPtr printer, int level, [In] DOCINFOA docInfo);

        [DllImport("winspool.drv", EntryPoint = "EndDocPrinter", SetLastError = true)]
        private static extern bool EndDocPrinter(IntPtr printer);

        [DllImport("winspool.drv", EntryPoint = "StartPagePrinter", SetLastError = true)]
        private static extern bool StartPagePrinter(IntPtr printer);

        [DllImport("winspool.drv", EntryPoint = "EndPagePrinter", SetLastError = true)]
        private static extern bool EndPagePrinter(IntPtr printer);

        [DllImport("winspool.drv", EntryPoint = "WritePrinter", SetLastError = true)]
        private static extern bool WritePrinter(IntPtr printer, byte[] bytes, int count, out int written);

        /// <summary>
        /// Sends the text as one RAW document, in UTF-8 as ZPLBuilder's ^FH escapes assume.
        /// Returns whether every byte was written.
        /// </summary>
        public static bool SendStringToPrinter(string printerName, string data)
        {
            byte[] bytes = Encoding.UTF8.GetBytes(data);
            // If the printer cannot be opened, nothing was started, so it returns false without a
            // handle to close.
            if (!OpenPrinter(printerName, out IntPtr printer, IntPtr.Zero))
                return false;

            int written = 0;
            try
            {
                // The RAW data type makes the spooler pass the bytes through without driver
                // rendering.
                if (StartDocPrinter(printer, 1, new DOCINFOA { pDocName = "Barcode Labels", pDataType = "RAW" }))
                {
                    if (StartPagePrinter(printer))
                    {
                        WritePrinter(printer, bytes, bytes.Length, out written);
                        EndPagePrinter(printer);
                    }
                    // The document is ended even when the page could not be started, and the
                    // finally closes the handle even if a call throws.
                    EndDocPrinter(printer);
                }
            }
            finally
            {
                ClosePrinter(printer);
            }
            // written stays 0 when the document or page fails, so non-empty data then gives false;
            // empty data gives true.
            return written == bytes.Length;
        }
    }
}
