/*
 * Text label element built on BaseBarcodeLabelModel. It adds the label text and two alignment
 * settings, and the alignments raise change notifications like the base properties. The LabelEnum
 * constructor names the element after its label type and gives it fixed default placement, size
 * and font.
 */
using System.Drawing;
using System.Windows.Forms;
using BarcodePrinter.Enums;
using BarcodePrinter.Helpers;
using Newtonsoft.Json;
using System.ComponentModel;

namespace BarcodePrinter.Models
{
    public class LabelModel : BaseBarcodeLabelModel
    {
        private ContentAlignment _textAlign;
        private HorizontalAlignment _horizontalAlignment;
        private string _text;

        [Browsable(false)]
        [NotBindable(true)]
        [JsonIgnore]
        public string Text
        {
            get { return _text; }
            set { _text = value; }
        }

        [Browsable(false)]
        public ContentAlignment TextAlign
        {
            get { return _textAlign; }
            set
            {
                if (_textAlign == value) return;
                _textAlign = value;
                OnPropertyChanged(() => TextAlign);
            }
        }

        /// <summary>
        /// Shown as TextAlignment in a property grid but excluded from JSON, so of the two
        /// alignments only TextAlign is saved.
        /// </summary>
        [DisplayName("TextAlignment")]
        [NotBindable(true)]
        [JsonIgnore]
        public HorizontalAlignment HorizontalAlignment
        {
            get { return _horizontalAlignment; }
            set
            {
                if (_horizontalAlignment == value) return;
                _horizontalAlignment = value;
                OnPropertyChanged(() => HorizontalAlignment);
            }
        }

        public LabelModel()
        {
        }

        public LabelModel(LabelEnum labelEnum)
        {
            LabelType = labelEnum;
            Visible = true; 
            Name = LabelType.ToString();
            Location = new Point(10, 10);
            Height = 15;
            Width = 100;
            // Replaces the base default font with a freshly parsed one, which also runs the Font
            // setter and so syncs Size.
            Font = Utilities.StringToFont("ZPL Font 0:10:1");
        }

    }
}
