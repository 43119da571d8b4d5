/*
 * Builds a status strip with three stretching labels: application name and version, branch, and
 * internet status. The constructor only creates the labels. Start styles them, adds them to Items
 * and fills in their text, so nothing shows until Start runs. The internet label is hidden unless
 * UserSettings.UseWebApi is set.
 */
using BarcodePrinter.Models;
using BarcodePrinter.ViewModels;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace BarcodePrinter.Views
{
    public partial class CustomStatusStrip : StatusStrip
    {
        private ToolStripStatusLabel applicationNameStatusLabel;
        private ToolStripStatusLabel branchIdStatusLabel;
        private ToolStripStatusLabel internetStatusLabel;
        
        public CustomStatusStrip()
        {
            applicationNameStatusLabel = new System.Windows.Forms.ToolStripStatusLabel();
            branchIdStatusLabel = new System.Windows.Forms.ToolStripStatusLabel();
            internetStatusLabel = new System.Windows.Forms.ToolStripStatusLabel();
        }

        public void Start(Branch branch)
        {
            applicationNameStatusLabel.ForeColor = Color.Black;
            applicationNameStatusLabel.Name = "applicationNameStatusLabel";
            applicationNameStatusLabel.Size = new Size(188, 17);
            // With Spring on all three labels, they share the strip's free width rather than
            // keeping the 188-pixel width.
            applicationNameStatusLabel.Spring = true;
            applicationNameStatusLabel.Text = "Barcode Printer X.X.X.X";

            branchIdStatusLabel.ForeColor = Color.Black;
            branchIdStatusLabel.Name = "branchIdStatusLabel";
            branchIdStatusLabel.Size = new Size(188, 17);
            branchIdStatusLabel.Spring = true;
            branchIdStatusLabel.Text = "XX - BranchName";

            // Each label sets its own black ForeColor, which overrides the white ForeColor set on
            // the strip below.
            internetStatusLabel.ForeColor = Color.Black;
            internetStatusLabel.Name = "internetStatusLabel";
            internetStatusLabel.Size = new Size(188, 17);
            internetStatusLabel.Spring = true;
            internetStatusLabel.Text = "Intenet Staus : ";

            if (!UserSettings.UseWebApi)
                internetStatusLabel.Visible = false;

            this.BackColor = SystemColors.Control;
            this.Font = new Font("Calibri", 9.75F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.ForeColor = Color.White;
            this.Items.AddRange(new ToolStripItem[] { applicationNameStatusLabel, branchIdStatusLabel, internetStatusLabel });
            this.Location = new Point(0, 578);
            this.Name = "statusStrip";
            this.RenderMode = ToolStripRenderMode.Professional;
            this.Size = new Size(800, 22);
            this.SizingGrip = false;
            this.TabIndex = 26;
            this.Text = "statusStrip";

            // UsageMode is Runtime only when the program runs, not in the designer. At runtime the
            // fixed text is replaced by the assembly's product name and version; the designer
            // keeps the fixed text.
            if (LicenseManager.UsageMode == LicenseUsageMode.Runtime)
            {
                applicationNameStatusLabel.Text = Application.ProductName + " " + Application.ProductVersion;
            }

            // branch must not be null. Example: BranchId 3 and BranchName "Main" give "3 - Main".
            branchIdStatusLabel.Text = branch.BranchId + " - " + branch.BranchName;
        }
    }
}
