/*
 * Marker attribute with no data that can be applied to any kind of target.
 */
using System;

namespace BarcodePrinter.Enums
{
    [AttributeUsage(AttributeTargets.All)]
    public class RequiredAttribute : Attribute
    {
        public RequiredAttribute()
        {
        }
    }
}
