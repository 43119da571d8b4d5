/*
 * Runs Ghostscript in-process through its native DLL, using command-line style arguments. Each
 * RunPS call goes through CallAPI, which creates a fresh interpreter instance, initializes it with
 * the arguments (which runs the whole job), then exits and deletes it in Cleanup, so no instance
 * is kept between calls.
 */
using System;
using System.Runtime.InteropServices;

namespace ZENMETEC.BarCodePrinter.GhostScript
{
    [ComVisible(false)]
    public class GhostScriptAPI
    {
        [DllImport("gsdll32.dll", EntryPoint = "gsapi_new_instance")]
        private static extern int CreateAPIInstance(out IntPtr pinstance, IntPtr caller_handle);

        [DllImport("gsdll32.dll", EntryPoint = "gsapi_init_with_args")]
        private static extern int InitAPI(IntPtr instance, int argc, IntPtr argv);

        /// <summary>
        /// This overload relies on default ANSI marshalling to pass argv to Ghostscript as an array
        /// of char pointers.
        /// </summary>
        [DllImport("gsdll32.dll", EntryPoint = "gsapi_init_with_args")]
        private static extern int InitAPI(IntPtr instance, int argc, string[] argv);

        [DllImport("gsdll32.dll", EntryPoint = "gsapi_exit")]
        private static extern int ExitAPI(IntPtr instance);

        [DllImport("gsdll32.dll", EntryPoint = "gsapi_delete_instance")]
        private static extern void DeleteAPIInstance(IntPtr instance);

        [DllImport("gsdll32.dll", EntryPoint = "gsapi_set_stdio")]
        private static extern int SetStandardInputOutput(IntPtr instance, gsdll_stdio_Delegate stdin_fn, gsdll_stdio_Delegate stdout_fn, gsdll_stdio_Delegate stderr_fn);

        private static void CallAPI(string[] args)
        {
            IntPtr gsInstancePtr;
            
            // create an instance of the Ghostscript API
            CreateAPIInstance(out gsInstancePtr, IntPtr.Zero);

            // call the API initialization function with the specified arguments
            InitAPI(gsInstancePtr, args.Length, args);

            // shut down and cleanly dispose of the instance of the Ghostscript API
            Cleanup(gsInstancePtr);
        }

        /// <summary>
        /// Copies each character's low byte and appends a zero terminator, so "ab" becomes the
        /// three bytes 0x61 0x62 0x00, and characters above 255 lose their high byte.
        /// </summary>
        private static byte[] StringToAnsi(string original)
        {
            byte[] retVal = new byte[original.Length + 1];

            for (int i = 0; i < original.Length; ++i)
                retVal[i] = (byte)original[i];

            retVal[original.Length] = 0;

            return retVal;
        }

        /// <summary>
        /// Exit has to come before delete, and the instance pointer must not be used after this.
        /// </summary>
        private static void Cleanup(IntPtr gsInstancePtr)
        {
            ExitAPI(gsInstancePtr);
            DeleteAPIInstance(gsInstancePtr);
        }


        public static void RunPS(string[] args)
        {
            CallAPI(args);
        }
    }
}
