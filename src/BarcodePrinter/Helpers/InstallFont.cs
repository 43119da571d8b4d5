/*
 * Copies the shipped TrueType file into the per-user fonts folder and, on Windows, registers it
 * and loads it into the running session. Nothing is done once a family with that exact name is
 * found installed.
 */
using System;
using System.Drawing.Text;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace BarcodePrinter.Helpers
{
    /// <summary>
    /// Installs the label font for the current user when its family is missing and its file is shipped
    /// beside the executable. Without it the labels use the default font.
    /// </summary>
    public static class InstallFont
    {
        private const string FamilyName = "ZPL Font 0";
        private const string FileName = "ZPL Font 0.ttf";

        [DllImport("gdi32.dll", CharSet = CharSet.Unicode)]
        private static extern int AddFontResource(string fileName);

        public static void Install()
        {
            string source = Path.Combine(Application.StartupPath, FileName);
            if (!File.Exists(source))
                return;
            // The collection is disposed after the check; the copy below runs only when no
            // installed family has the exact name.
            using (var fonts = new InstalledFontCollection())
                if (fonts.Families.Any(f => f.Name == FamilyName))
                    return;

            try
            {
                bool windows = Environment.OSVersion.Platform == PlatformID.Win32NT;
                string folder = windows
                    ? Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), @"Microsoft\Windows\Fonts")
                    : Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".fonts");
                Directory.CreateDirectory(folder);
                string target = Path.Combine(folder, FileName);
                // Overwrite is allowed, so a file left by an earlier attempt is replaced.
                File.Copy(source, target, true);
                if (windows)
                {
                    // The registry value records the font for later sessions; AddFontResource
                    // makes it usable in this one without signing in again.
                    Microsoft.Win32.Registry.SetValue(@"HKEY_CURRENT_USER\Software\Microsoft\Windows NT\CurrentVersion\Fonts", FamilyName + " (TrueType)", target);
                    AddFontResource(target);
                }
            }
            catch (Exception ex)
            {
                // Any failure is logged, and the program goes on with the default font.
                LogsHelper.Print("Failed installing the label font.", ex.ToString());
            }
        }
    }
}
