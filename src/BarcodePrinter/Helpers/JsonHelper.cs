using System;
using System.IO;
using Newtonsoft.Json;

namespace BarcodePrinter.Helpers
{
    /// <summary>
    /// Reads and writes the program's JSON files: the sync settings and the label formats.
    /// </summary>
    public static class JsonHelper
    {
        /// <summary>
        /// A missing or empty file gives a new T, so the start can go on in database mode.
        /// </summary>
        public static T GetSyncSetting<T>(string path) where T : class, new()
        {
            return JsonConvert.DeserializeObject<T>(ReadJsonFile(path)) ?? new T();
        }

        /// <summary>
        /// A missing file gives "", which deserializes to null.
        /// </summary>
        public static string ReadJsonFile(string path)
        {
            return File.Exists(path) ? File.ReadAllText(path) : "";
        }

        /// <summary>
        /// Writes indented JSON with the type names of members whose type differs from their
        /// declared one, so that a saved format's labels read back as LabelModel and BarcodeModel.
        /// </summary>
        public static bool WriteJsonFile(object obj, string path)
        {
            try
            {
                File.WriteAllText(path, JsonConvert.SerializeObject(obj, Formatting.Indented, new JsonSerializerSettings { TypeNameHandling = TypeNameHandling.Auto }));
                return true;
            }
            catch (Exception ex)
            {
                LogsHelper.Print("Failed writing " + path, ex.ToString());
                return false;
            }
        }
    }
}
