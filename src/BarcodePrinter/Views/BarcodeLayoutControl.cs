/*
 * Shows a label layout as a white panel centred inside this control. Load sizes the control to
 * three times the label's PanelModel size, or 310×225 when BarcodeLabelVM is null.
 * LoadBarcodeLayout then sizes the panel to PanelModel, centres it and fills it with the view
 * model's controls. BarcodeLabelVM must be set before LoadBarcodeLayout or BindObjects, and Load
 * should run first so the centring uses the final size.
 */
using System.Windows.Forms;
using System.Drawing;
using BarcodePrinter.ViewModels;
using BarcodePrinter.Models;

namespace BarcodePrinter.Views
{
    public partial class BarcodeLayoutControl : UserControl
    {
        public BarcodeLabelVM BarcodeLabelVM { get; set; }
        public BarcodeLayoutControl()
        {
            InitializeComponent();
            this.Location = new Point(0, 0);
            this.Anchor = AnchorStyles.None;


            panel.AutoScroll = false;
            panel.BackColor = Color.White;
            panel.Anchor = AnchorStyles.None;
        }

        public void Load()
        {
            // Example: a PanelModel 100 wide and 75 high makes this control 300×225.
            this.Width = this.BarcodeLabelVM == null ? 310 : this.BarcodeLabelVM.BarcodeFormatPack.PanelModel.Width * 3;
            this.Height = this.BarcodeLabelVM == null ? 225 : this.BarcodeLabelVM.BarcodeFormatPack.PanelModel.Height * 3;

        }

        public void LoadBarcodeLayout()
        {
            panel.Width = this.BarcodeLabelVM.BarcodeFormatPack.PanelModel.Width;
            panel.Height = this.BarcodeLabelVM.BarcodeFormatPack.PanelModel.Height;
           
            // Integer centring: with the control at 300×225 and the panel at 100×60, Left is
            // 150−50=100 and Top is 5+112−30=87.
            panel.Left = this.Width / 2 - panel.Width / 2;
            panel.Top = 5 + this.Height / 2 - panel.Height / 2;
            // Clearing first lets repeated calls replace the layout rather than stack a second
            // copy of the controls.
            panel.Controls.Clear();

            foreach (Control control in this.BarcodeLabelVM.LabelControlList)
            {
                panel.Controls.Add(control);
                // Each control is raised as it is added, so later list entries draw over earlier
                // ones.
                control.BringToFront();
                if (control is Label)
                    control.BringToFront();

                control.Invalidate();
                panel.Invalidate();
            }
        }

        public void BindObjects()
        {
            // Call once, because a second binding to the same panel property throws.
            // OnPropertyChanged writes each panel resize straight back to PanelModel.
            panel.DataBindings.Add("Width", this.BarcodeLabelVM.BarcodeFormatPack.PanelModel, "Width", true, DataSourceUpdateMode.OnPropertyChanged);
            panel.DataBindings.Add("Height", this.BarcodeLabelVM.BarcodeFormatPack.PanelModel, "Height", true, DataSourceUpdateMode.OnPropertyChanged);
        }
    }
}
