using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using BarcodePrinter.Helpers;
using BarcodePrinter.Models;
using Cobainsoft.Windows.Forms;

namespace BarcodePrinter.ViewModels
{
    /// <summary>
    /// One label: its format, its text, how many to print, and the controls that show and print it.
    /// The format's models are held at the format's Scale, and the controls are bound to them.
    /// </summary>
    public class BarcodeLabelVM
    {
        public LabelTextVM LabelTextVM { get; private set; }
        public BarcodeFormatPack BarcodeFormatPack { get; private set; }
        public int PrintCount { get; set; } = 1;
        public BindingList<Control> LabelControlList { get; } = new BindingList<Control>();

        public BarcodeLabelVM() : this(UserSettings.Instance.Format)
        {
        }

        public BarcodeLabelVM(string format)
        {
            BarcodeFormatPack = new BarcodeFormatPack(format).PopulateLabels();
            this.ScaleLabelModelListUp(BarcodeFormatPack.BaseBarcodeLabelModelList);
            LabelTextVM = new LabelTextVM(true);

            foreach (BaseBarcodeLabelModel model in BarcodeFormatPack.BaseBarcodeLabelModelList)
            {
                Control control;
                string member, text;
                if (model is BarcodeModel)
                {
                    control = new BarcodeControl { BarcodeType = (BarcodeType)(int)UserSettings.Instance.BarcodeType };
                    member = text = "Data";
                }
                else
                {
                    control = new Label { AutoSize = false, UseMnemonic = false };
                    member = "Text";
                    text = model.LabelType.ToString();
                }
                // A context of its own keeps the bindings live while the control has no parent:
                // imported labels are printed without ever being shown.
                control.BindingContext = new BindingContext();
                Utilities.BindObjectToControl(control, model);
                control.DataBindings.Add(member, LabelTextVM, text);
                LabelControlList.Add(control);
            }
            Utilities.ReadBindingsOnChange(LabelTextVM, LabelControlList.ToArray());
        }

        /// <summary>
        /// A label needs a product and at least one copy.
        /// </summary>
        public bool Validate()
        {
            if (LabelTextVM.Product.ProductId == 0)
            {
                MessageBox.Show("Please choose a product first.", Application.ProductName);
                return false;
            }
            if (PrintCount <= 0)
            {
                MessageBox.Show("Print count must be at least 1.", Application.ProductName);
                return false;
            }
            return true;
        }

        public void UpdateLabelText(long productId)
        {
            LabelTextVM.Update(new Product(productId, LabelTextVM.Branch));
        }
    }
}
