/*
 * Loads a label format definition from a JSON file and converts label geometry between two
 * coordinate scales. PopulateLabels builds a pack from the file named by the pack's Format. The
 * two scaling methods are mirror images: they walk a list of label models by reflection and either
 * divide or multiply every size and position by the pack's Scale, then do the same to the panel's
 * width and height.
 */
using BarcodePrinter.Models;
using BarcodePrinter.ViewModels;
using Newtonsoft.Json;
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace BarcodePrinter.Helpers
{
    public static class ExtensionMethods
    {
        /// <summary>
        /// Reads StartupPath\Formats\{Format}.json and returns a newly deserialized pack; only the
        /// receiver's Format is used.
        /// </summary>
        public static BarcodeFormatPack PopulateLabels(this BarcodeFormatPack _barcodeFormatPack)
        {
            var path = Application.StartupPath + @"\Formats\" + _barcodeFormatPack.Format + ".json";
            // TypeNameHandling.All makes the deserializer honour the type names stored in the
            // JSON, so derived label model types are restored rather than their base types.
            JsonSerializerSettings settings = new JsonSerializerSettings() { TypeNameHandling = TypeNameHandling.All };
            // Reassigning the parameter does not change the caller's variable, so callers must use
            // the returned pack.
            _barcodeFormatPack = JsonConvert.DeserializeObject<BarcodeFormatPack>(JsonHelper.ReadJsonFile(path), settings);
            return _barcodeFormatPack;
        }

        /// <summary>
        /// Shrinks each item in place by dividing by Scale and returns the same view model for
        /// chaining.
        /// </summary>
        public static BarcodeLabelVM ScaleLabelModelListDown(this BarcodeLabelVM _barcodeLabelVM, dynamic _list)
        {
            var scale = _barcodeLabelVM.BarcodeFormatPack.Scale;
            foreach (var item in _list)
            {
                foreach (var p in item.GetType().GetProperties())
                {
                    var prop = (PropertyInfo)p;
                    // Only properties whose names also exist on BaseBarcodeLabelModel are scaled,
                    // and only int, double, Point and Font types; everything else is left
                    // untouched.
                    if (typeof(BaseBarcodeLabelModel).GetProperty(prop.Name) != null)
                    {
                        if (prop.PropertyType == typeof(int))
                        {
                            // Convert.ToInt32 rounds half to even: with Scale 2, a value of 5
                            // becomes 2.5 and then 2.
                            prop.SetValue(item, Convert.ToInt32(Convert.ToDouble(prop.GetValue(item, null)) / scale), null);
                        }
                        else if (prop.PropertyType == typeof(double))
                        {
                            prop.SetValue(item, Convert.ToDouble(prop.GetValue(item, null)) / scale, null);
                        }
                        else if (prop.PropertyType == typeof(Point))
                        {
                            var _p = (Point)prop.GetValue(item, null);
                            prop.SetValue(item, new Point(Convert.ToInt32(_p.X / scale), Convert.ToInt32(_p.Y / scale)), null);
                        }
                        else if (prop.PropertyType == typeof(Font))
                        {
                            var _p = (Font)prop.GetValue(item, null);
                            // Builds a replacement Font with the same family and style, because a
                            // Font's size cannot be changed in place.
                            prop.SetValue(item, new Font(_p.FontFamily, _p.Size / (float)scale, _p.Style), null);
                        }
                    }
                }
            }
            // The panel itself is scaled after its items, with the same rounding.
            _barcodeLabelVM.BarcodeFormatPack.PanelModel.Width = Convert.ToInt32(_barcodeLabelVM.BarcodeFormatPack.PanelModel.Width / scale);
            _barcodeLabelVM.BarcodeFormatPack.PanelModel.Height = Convert.ToInt32(_barcodeLabelVM.BarcodeFormatPack.PanelModel.Height / scale);
            return _barcodeLabelVM;
        }

        /// <summary>
        /// Inverse of ScaleLabelModelListDown: multiplies by Scale instead of dividing.
        /// </summary>
        public static BarcodeLabelVM ScaleLabelModelListUp(this BarcodeLabelVM _barcodeLabelVM, dynamic _list)
        {
            var scale = _barcodeLabelVM.BarcodeFormatPack.Scale;
            foreach (var item in _list)
            {
                foreach (var p in item.GetType().GetProperties())
                {
                    var prop = (PropertyInfo)p;
                    if (typeof(BaseBarcodeLabelModel).GetProperty(prop.Name) != null)
                    {
                        if (prop.PropertyType == typeof(int))
                        {
                            // Integer rounding is not undone: 5 scaled down by 2 gives 2, and
                            // scaling back up gives 4, not 5.
                            prop.SetValue(item, Convert.ToInt32(Convert.ToDouble(prop.GetValue(item, null)) * scale), null);
                        }
                        else if (prop.PropertyType == typeof(double))
                        {
                            prop.SetValue(item, Convert.ToDouble(prop.GetValue(item, null)) * scale, null);
                        }
                        else if (prop.PropertyType == typeof(Point))
                        {
                            var _p = (Point)prop.GetValue(item, null);
                            prop.SetValue(item, new Point(Convert.ToInt32(_p.X * scale), Convert.ToInt32(_p.Y * scale)), null);
                        }
                        else if (prop.PropertyType == typeof(Font))
                        {
                            var _p = (Font)prop.GetValue(item, null);
                            prop.SetValue(item, new Font(_p.FontFamily, _p.Size * (float)scale, _p.Style), null);
                        }
                    }
                }
            }
            // Enlarges the panel last, with the same rounding as its items.
            _barcodeLabelVM.BarcodeFormatPack.PanelModel.Width = Convert.ToInt32(_barcodeLabelVM.BarcodeFormatPack.PanelModel.Width * scale);
            _barcodeLabelVM.BarcodeFormatPack.PanelModel.Height = Convert.ToInt32(_barcodeLabelVM.BarcodeFormatPack.PanelModel.Height * scale);
            return _barcodeLabelVM;
        }

    }
}
