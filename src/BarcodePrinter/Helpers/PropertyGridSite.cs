using System;
using System.ComponentModel;

namespace BarcodePrinter.Helpers
{
    /// <summary>
    /// The site the designer's property grid runs in: outside design mode, with no services of its own.
    /// </summary>
    public class PropertyGridSite : ISite
    {
        public PropertyGridSite(IComponent component)
        {
            Component = component;
        }

        public IComponent Component { get; }
        public IContainer Container => null;
        public bool DesignMode => false;
        public string Name { get; set; }

        public object GetService(Type serviceType) => null;
    }
}
