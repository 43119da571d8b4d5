/*
 * Appends timestamped entries to one log file per day; each entry is the time and message on one
 * line and the detail on the next.
 */
using System;
using System.IO;
using System.Windows.Forms;

namespace BarcodePrinter.Helpers
{
    public static class LogsHelper
    {
        /// <summary>
        /// Appends the message and its detail to Logs\yyyy-MM-dd.log beside the executable.
        /// </summary>
        public static void Print(string message, string detail)
        {
            // Any failure to write is swallowed, so logging never throws into the caller.
            try
            {
                string folder = Path.Combine(Application.StartupPath, "Logs");
                Directory.CreateDirectory(folder);
                File.AppendAllText(Path.Combine(folder, DateTime.Now.ToString("yyyy-MM-dd") + ".log"),
                    DateTime.Now.ToString("HH:mm:ss") + " " + message + Environment.NewLine + detail + Environment.NewLine);
            }
            catch (Exception)
            {
            }
        }
    }
}
