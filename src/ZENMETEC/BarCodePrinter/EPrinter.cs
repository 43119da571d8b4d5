using System.Runtime.InteropServices;

namespace ZENMETEC.BarCodePrinter
{
    /// <summary>
    /// COM source (events) interface that Printer names in ComSourceInterfaces. Printer raises no
    /// events, so it has no members.
    /// </summary>
    [ComVisible(true), Guid("AB57BAAF-9DF9-4635-B80B-16DAC0FC135C")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface EPrinter
    {
    }
}
