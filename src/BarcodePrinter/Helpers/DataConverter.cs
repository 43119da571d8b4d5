/*
 * Gives static helpers for converting values. Date strings are reformatted, a seconds offset
 * becomes a time from now, and a list of objects becomes a DataTable through reflection.
 * EnumerationConverter is a type converter that shows enum values as their Description text and
 * reads that text back.
 */
using System;
using System.Data;
using System.Reflection;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;

namespace BarcodePrinter.Helpers
{
    public static class DataConverter
    {
        /// <summary>
        /// When TryParse fails, dte stays DateTime.MinValue, so text that does not parse gives
        /// "0001-01-01 00:00:00" instead of an error. Parsing uses the current culture.
        /// </summary>
        public static String toDateFormat(String value)
        {
            DateTime.TryParse(value, out DateTime dte);
            return dte.ToString("yyyy-MM-dd HH:mm:ss");
        }
        /// <summary>
        /// Parses the same way as the overload above, so text that does not parse is formatted as
        /// DateTime.MinValue in the given format.
        /// </summary>
        public static String toDateFormat(String value, String format)
        {
            DateTime.TryParse(value, out DateTime dte);
            return dte.ToString(format);
        }
        /// <summary>
        /// Adds the given seconds to the current local time, so 60 gives one minute from now.
        /// </summary>
        public static DateTime DateParser(int seconds)
        {
            DateTime date = System.DateTime.Now;
            date = date.AddSeconds(seconds);
            return date;
        }

        /// <summary>
        /// Builds one column per public instance property, named after the property, and one row
        /// per item with the values in the same property order. The table is named after T.
        /// </summary>
        public static DataTable ToDataTable<T>(this List<T> items)
        {
            DataTable tb = new DataTable(typeof(T).Name);
            PropertyInfo[] prop = typeof(T).GetProperties(BindingFlags.Public | BindingFlags.Instance);

            foreach (PropertyInfo pi in prop)
            {
                // DataTable columns cannot have a Nullable<T> type, so an int? property becomes an
                // int column.
                Type t = pi.PropertyType.IsGenericType && pi.PropertyType.GetGenericTypeDefinition() == typeof(Nullable<>) ? Nullable.GetUnderlyingType(pi.PropertyType) : pi.PropertyType;
                tb.Columns.Add(pi.Name, t);
            }

            foreach (var item in items)
            {
                object[] values = new object[prop.Length];
                for (int i = 0; i < prop.Length; i++)
                {
                    values[i] = prop[i].GetValue(item, null);
                }

                tb.Rows.Add(values);
            }

            return tb;
        }

    }

    /// <summary>
    /// Used as a component-model TypeConverter for one enum type, given in the constructor. It
    /// converts only to and from string.
    /// </summary>
    public class EnumerationConverter : EnumConverter
    {
        Type enumType;
        public EnumerationConverter(Type type) : base(type)
        {
            enumType = type;
        }

        public override bool CanConvertTo(ITypeDescriptorContext context, Type destType)
        {
            return destType == typeof(string);
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destType)
        {
            // A combination of flags has no member of its own, so it shows as the members' names.
            string name = Enum.GetName(enumType, value);
            // GetName returns null when the value is not exactly one defined member, for example
            // an undefined number.
            if (name == null)
                return value.ToString();
            // Looks up the field of the matching member and reads its DescriptionAttribute.
            // Members without one fall back to their name through value.ToString().
            DescriptionAttribute da = (DescriptionAttribute)Attribute.GetCustomAttribute(enumType.GetField(name), typeof(DescriptionAttribute));
            if (da != null)
            {
                return da.Description;
            }
            return value.ToString();
        }

        public override bool CanConvertFrom(ITypeDescriptorContext context, Type srcType)
        {
            return srcType == typeof(string);
        }

        /// <summary>
        /// Tries each field's Description first, with an exact, case-sensitive match. It then falls
        /// back to Enum.Parse on the member name, which throws when neither matches. A value that
        /// is not a string throws at the cast.
        /// </summary>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            foreach (FieldInfo fi in enumType.GetFields())
            {
                DescriptionAttribute dna = (DescriptionAttribute)Attribute.GetCustomAttribute(fi, typeof(DescriptionAttribute));

                if ((dna != null) && ((string)value == dna.Description))
                    return Enum.Parse(enumType, fi.Name);
            }
            return Enum.Parse(enumType, (string)value);
        }
    }

}
