/*
 * Callback signature passing an instance pointer, an ANSI-marshalled string and its length.
 */
using System;
using System.Runtime.InteropServices;

namespace ZENMETEC.BarCodePrinter.GhostScript
{
    [ComVisible(false)]
    internal delegate int gsdll_stdio_Delegate(IntPtr instance, [MarshalAs(UnmanagedType.LPStr)] string str, int length);
}
