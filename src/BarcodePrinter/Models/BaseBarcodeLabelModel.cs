/*
 * Shared base for the printable label elements. It holds position, size, visibility, name and
 * font, and raises INotifyPropertyChanged so bound editors refresh. Each setter returns early when
 * the value is unchanged, and Height, Width and Size also ignore values below 1, so invalid input
 * keeps the old value. Font and Size are kept in step: setting either one updates the other.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq.Expressions;
using BarcodePrinter.Enums;
using BarcodePrinter.Helpers;
using Newtonsoft.Json;

namespace BarcodePrinter.Models
{
    public abstract class BaseBarcodeLabelModel : INotifyPropertyChanged
    {
        protected bool visible = true;
        protected Point location;
        protected int height;
        protected int width;
        protected string name = "";
        /// <summary>
        /// The font is parsed from this spec by Utilities.StringToFont, while size starts at 10.0
        /// on its own; the two are only synchronised once Font or Size is set.
        /// </summary>
        protected Font font = Utilities.StringToFont("ZPL Font 0:10:1");
        protected float size = 10.0f;

        public bool Visible
        {
            get { return visible; }
            set
            {
                if (visible == value) return;
                visible = value;
                OnPropertyChanged(() => Visible);
            }
        }

        public Point Location
        {
            get { return location; }
            set
            {
                if (location == value) return;
                location = value;
                OnPropertyChanged(() => Location);
            }
        }

        public int Height
        {
            get { return height; }
            set
            {
                // Values below 1 are dropped without notice; for example, Height = 0 keeps the
                // current height and raises no event.
                if (value < 1) return;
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
                if (value < 1) return;
                if (width == value) return;
                width = value;
                OnPropertyChanged(() => Width);
            }
        }

        [Browsable(false)]
        public Font Font
        {
            get { return font;}
            set
            {
                if (font == value) return;
                font = value;
                // Assigning Size re-enters Font once with a fresh Font of the same family, style
                // and new size. The loop stops because Size stores its value before calling back,
                // so its equality guard returns. Example: setting a 12pt font while size is 10
                // makes Size 12, and font is then replaced by a new 12pt copy.
                Size = value.Size;
                OnPropertyChanged(() => Font);
            }
        }

        /// <summary>
        /// Size is excluded from JSON and binding; it follows whenever Font is assigned, so only
        /// Font carries the size.
        /// </summary>
        [NotBindable(true)]
        [JsonIgnore]
        public float Size
        {
            get { return size; }
            set
            {
                if (value < 1) return;
                if (size == value) return;
                size = value;
                // The font is rebuilt at the new size, keeping family and style. Because size was
                // stored first, the Font setter's call back into Size ends at its equality check.
                Font = new Font(font.FontFamily, value, font.Style);
                OnPropertyChanged(() => Font);
            }
        }

        [Browsable(false)]
        public string Name
        {
            get { return name; }
            set
            {
                if (name == value) return;
                name = value;
                OnPropertyChanged(() => Name);
            }
        }
        
        [NotBindable(true)]
        [Browsable(false)]
        public LabelEnum LabelType { get; set; }
        
        public event PropertyChangedEventHandler PropertyChanged;
        
        /// <summary>
        /// Resolves the property name from the lambda through Utilities.Name and raises
        /// PropertyChanged with it; nothing happens when no handler is attached.
        /// </summary>
        protected void OnPropertyChanged(Expression<Func<object>> property)
        {
            var name = Utilities.Name(property);
            if (PropertyChanged == null) return;
            PropertyChanged(this, new PropertyChangedEventArgs(name));
        }
    }
}
