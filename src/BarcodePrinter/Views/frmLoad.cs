using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace BarcodePrinter.Views
{
    /// <summary>
    /// Loading screen: shows the message while its BackgroundWorker runs, and closes itself when the
    /// work completes, with or without an error.
    /// </summary>
    public class frmLoad : Form
    {
        public BackgroundWorker BackgroundWorker { get; } = new BackgroundWorker();

        public frmLoad(string message, string title)
        {
            Text = title;
            ClientSize = new Size(420, 110);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            ControlBox = false;
            Controls.Add(new Label { Text = message, Location = new Point(15, 15), Size = new Size(390, 40) });
            Controls.Add(new ProgressBar { Style = ProgressBarStyle.Marquee, Location = new Point(15, 65), Size = new Size(390, 22) });
            Shown += (s, e) => BackgroundWorker.RunWorkerAsync();
            BackgroundWorker.RunWorkerCompleted += (s, e) => Close();
        }
    }
}
