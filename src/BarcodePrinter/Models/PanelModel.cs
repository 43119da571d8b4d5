/*
 * Keeps a panel's height and width and raises PropertyChanged with the property name, which
 * Utilities.Name takes from a lambda. An event is raised only when a setter changes the value. The
 * constructor writes the fields directly, so the starting size raises no event.
 */
using System;
using System.Linq.Expressions;
using System.ComponentModel;
using BarcodePrinter.Helpers;

namespace BarcodePrinter.Models
{
    public class PanelModel : INotifyPropertyChanged
    {
        private int height, width;
        public int Height
        {
            get { return height; }
            set 
            {
                // Setting the same value again returns early, so bound listeners see no redundant
                // change events.
                if (height == value) return;
                height = value;
                OnPropertyChanged(() => Height);
            }
        }
        public int Width
        {
            get { return width; }
            set 
            {
                if (width == value) return;
                width = value;
                OnPropertyChanged(() => Width);
            }
        }
        public PanelModel(int _height, int _width)
        {
            height = _height;
            width = _width;
        }

        public event PropertyChangedEventHandler PropertyChanged;
        protected void OnPropertyChanged(Expression<Func<Object>> property)
        {
            string propertyName = Utilities.Name(property);
            if (PropertyChanged == null) return;
            PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
