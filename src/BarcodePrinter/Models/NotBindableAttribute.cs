/*
 * Marks a property with a NotBindable flag; the initialiser's true is always overwritten by the
 * constructor argument.
 */
using System;

namespace BarcodePrinter.Models
{
    [AttributeUsage(AttributeTargets.Property)]
    public class NotBindableAttribute : Attribute
    {
        public bool NotBindable { get; set; } = true;
        
        public NotBindableAttribute(bool _notBindable)
        {
            NotBindable = _notBindable;
        }
    }
}
