/*
 * Fills the pending list through the main window's search and add steps, then presses Print or
 * Print Preview. Print tests read back the jobs that land in the printer output folder, and
 * preview tests inspect the preview dialog. Every dialog a click raises is answered through
 * Dialogs. Each test disposes its main window at the end.
 */
using System.Drawing.Printing;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Xunit;

namespace BarcodePrinter.Tests
{
    /// <summary>Print and Print Preview of a pending list, as MainForm calls PrintFunction.</summary>
    public class PrintTests : Ui
    {
        /// <summary>Fresh Milk 1L ×2, Potato Chips 60g ×1, Orange Juice 500ml ×4.</summary>
        private static Views.MainForm PendingList()
        {
            var main = OpenMain();
            LabelTests.SearchAndPick(main, "milk", "Fresh Milk 1L");
            LabelTests.Add(main, 2);
            LabelTests.SearchAndPick(main, "chips", "Potato Chips 60g");
            LabelTests.Add(main, 1);
            LabelTests.SearchAndPick(main, "juice", "Orange Juice 500ml");
            LabelTests.Add(main, 4);
            return main;
        }

        /// <summary>
        /// Escapes part so that ZPL carets count literally: "^BC" matches the command text and is
        /// not read as a regex anchor.
        /// </summary>
        private static int Count(string text, string part) => Regex.Matches(text, Regex.Escape(part)).Count;

        [Fact]
        public void Print_SendsOneZplJobPerRowOfLabelsWithTheSettingsAndFields()
        {
            var main = PendingList();
            var seen = Dialogs(() => { });

            // The confirmation is answered No so the list stays, as the row count at the end
            // checks. Dialogs runs inside PrintedJobs, so jobs are collected once three have
            // appeared.
            var jobs = PrintedJobs(() => seen = Dialogs(() => Field<Button>(main, "btnPrint").PerformClick(), form => Press(form, "No")), 3);

            Assert.Equal(new[] { "Clear all Barcode?" }, seen);
            Assert.Equal(3, jobs.Count);
            Assert.All(jobs, job =>
            {
                Assert.StartsWith("^XA \n^LS-60\n^LT0\n^PR1\n~SD10", job);
                Assert.EndsWith("^XZ", job);
            });
            // Seven labels (2 + 1 + 4) in rows of three make the rows milk, milk, chips; juice ×3;
            // juice. That gives jobs of 3, 3 and 1 barcodes.
            Assert.Equal(new[] { 3, 3, 1 }, jobs.Select(job => Count(job, "^BC")));
            Assert.Equal(new[] { 2, 0, 0 }, jobs.Select(job => Count(job, "^FDFresh Milk 1L^FS")));
            Assert.Equal(new[] { 1, 3, 1 }, jobs.Select(job => Count(job, "^FDPotato Chips 60g^FS") + Count(job, "^FDOrange Juice 500ml^FS")));
            Assert.Contains("^CF0,22,22 \n^FB232,1,0,L\n^FO9,10 \n^FDFresh Milk 1L^FS", jobs[0]);
            Assert.Contains("^FDP75.00^FS", jobs[0]);
            Assert.Contains("^FD>;480001234567^FS", jobs[0]);
            Assert.Contains("^FD>;480001234568^FS", jobs[2]);
            Assert.Equal(3, LabelTests.Rows(main).Length);
            main.Dispose();
        }

        [Fact]
        public void Print_EAN13LabelsUseTheEAN13CommandWithTwelveDigits()
        {
            StartTests.Setting("BarcodeType", "1");
            var main = OpenMain();
            LabelTests.SearchAndPick(main, "milk", "Fresh Milk 1L");
            LabelTests.Add(main, 1);

            var jobs = PrintedJobs(() => Dialogs(() => Field<Button>(main, "btnPrint").PerformClick(), form => Press(form, "No")), 1);

            // With BarcodeType 1 the job carries the ^BE command and the twelve-digit data,
            // without the >; prefix seen on ^BC labels.
            Assert.Contains("^BEN,32,Y,N \n^FD480001234567^FS", jobs.Single());
            main.Dispose();
        }

        [Fact]
        public void Print_SendsCaretsInTheTextEscapedEachTimeAndKeepsTheLabelsText()
        {
            var main = OpenMain();
            LabelTests.Encode(main, "Jam ^ Co", "150", "200000000019");
            LabelTests.Add(main, 1);

            var jobs = PrintedJobs(() =>
            {
                for (int i = 0; i < 2; i++)
                    Dialogs(() => Field<Button>(main, "btnPrint").PerformClick(), form => Press(form, "No"));
            }, 2);

            // Both jobs carry the caret as _5E under ^FH. The escaping does not build up over two
            // prints, and the stored row text keeps the plain caret.
            Assert.All(jobs, job => Assert.Contains("^FH^FDJam _5E Co^FS", job));
            Assert.Equal(new[] { new[] { "Jam ^ Co", "1" } }, LabelTests.Rows(main));
            main.Dispose();
        }

        [Fact]
        public void PrintPreview_ShowsTheLabelsInRowsOfNumberPerRow()
        {
            var main = PendingList();
            PaperSize paper = null;
            bool printEnabled = true;

            // The preview is only inspected here, and Dialogs closes it afterwards because this
            // answer leaves it open.
            var seen = Dialogs(() => Field<Button>(main, "btnPrintPreview").PerformClick(), form =>
            {
                var preview = (PrintPreviewDialog)form;
                paper = preview.Document.DefaultPageSettings.PaperSize;
                // The first button of the preview dialog's toolbar is its print button, and it is
                // expected to be disabled.
                printEnabled = preview.Controls.OfType<ToolBar>().Single().Buttons[0].Enabled;
            });

            Assert.Equal(new[] { "PrintPreviewDialog" }, seen);
            Assert.Equal(130 * 3, paper.Width);
            Assert.Equal(100 * 3, paper.Height);
            Assert.False(printEnabled);
            main.Dispose();

            // The setting is written before OpenMain, so the new main window reads one label per
            // row, and the paper height is checked again.
            StartTests.Setting("NumberPerRow", "1");
            main = OpenMain();
            LabelTests.SearchAndPick(main, "milk", "Fresh Milk 1L");
            LabelTests.Add(main, 2);
            Dialogs(() => Field<Button>(main, "btnPrintPreview").PerformClick(), form => paper = ((PrintPreviewDialog)form).Document.DefaultPageSettings.PaperSize);
            Assert.Equal((80 + 20) * 3, paper.Height);
            main.Dispose();
        }
    }
}
