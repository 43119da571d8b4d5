/*
 * Turns a list of label view models into output on two paths: PrintBatch sends ZPL text to the
 * default printer, and PrintPreview draws the same labels into one bitmap shown in a preview
 * dialog. Both scale every model's controls down first and repeat each model's control list
 * PrintCount times. They then lay the copies out in rows of UserSettings.Instance.NumberPerRow and
 * scale the controls back up at the end. The label width and height used for every label come from
 * the last model in the list.
 */
using BarcodePrinter.Helpers;
using BarcodePrinter.ViewModels;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;

namespace BarcodePrinter
{
    public static class PrintFunction
    {
        public static void PrintBatch(BindingList<BarcodeLabelVM> BarcodeLabelList)
        {
            List<BindingList<Control>> controlsToPrint = new List<BindingList<Control>>();
            List<String> zplStrings = new List<string>();
            int barcodeWidth = 0;
            int barcodeHeight = 0;

            //Add barcode to control list for printing.
            foreach (BarcodeLabelVM model in BarcodeLabelList)
            {
                // Scaling changes the live controls themselves, which is why the loop at the end
                // scales them back up after printing.
                ExtensionMethods.ScaleLabelModelListDown(model, model.LabelControlList);
                barcodeWidth = model.BarcodeFormatPack.PanelModel.Width;
                barcodeHeight = model.BarcodeFormatPack.PanelModel.Height;

                // Adds the same list reference PrintCount times; a count of zero or less adds
                // nothing.
                for (int i = 0; i < model.PrintCount; i++)
                {
                    controlsToPrint.Add(model.LabelControlList);
                }
            }

            int numPerRowTemp = UserSettings.Instance.NumberPerRow;
            int QueueCount = controlsToPrint.Count;
            ZPLBuilder builder = new ZPLBuilder();

            foreach (BindingList<Control> controlList in controlsToPrint)
            {

                // The counter equals NumberPerRow only at the start of a row, so each row begins
                // with a new builder set to the label size.
                if (numPerRowTemp == UserSettings.Instance.NumberPerRow)
                {
                    builder = new ZPLBuilder();
                    builder.SetZplLabelSize(barcodeWidth, barcodeHeight);
                }
                builder.labelList.Add(controlList);
                numPerRowTemp--;
                QueueCount--;
                // A row is flushed when it is full or when the last label is added, so the final
                // row may be shorter. For example, 7 labels with 3 per row give three ZPL strings
                // holding 3, 3 and 1 labels.
                if (numPerRowTemp == 0 || QueueCount == 0)
                {
                    zplStrings.Add(builder.GenerateZPLCode());
                    numPerRowTemp = UserSettings.Instance.NumberPerRow;
                }
            }

            foreach (string zplString in zplStrings)
            {
                // The dialog is never shown; its PrinterSettings name the system default printer,
                // which receives each string as raw data.
                PrintDialog dialog = new PrintDialog();
                RawPrinterHelper.SendStringToPrinter(dialog.PrinterSettings.PrinterName, zplString);
            }

            //Revert Label because scaled down.
            foreach (BarcodeLabelVM model in BarcodeLabelList)
            {
                ExtensionMethods.ScaleLabelModelListUp(model, model.LabelControlList);
            }
        }

        public static void PrintPreview(BindingList<BarcodeLabelVM> BarcodeLabelList)
        {
            List<BindingList<Control>> controlsToPrint = new List<BindingList<Control>>();
            int barcodeWidth = 0;
            int barcodeHeight = 0;

            //Add barcode to control list for printing.
            foreach (BarcodeLabelVM model in BarcodeLabelList)
            {
                ExtensionMethods.ScaleLabelModelListDown(model, model.LabelControlList);
                barcodeWidth = model.BarcodeFormatPack.PanelModel.Width;
                barcodeHeight = model.BarcodeFormatPack.PanelModel.Height;

                for (int i = 0; i < model.PrintCount; i++)
                {
                    controlsToPrint.Add(model.LabelControlList);
                }
            }

            int numPerRowTemp = UserSettings.Instance.NumberPerRow;
            int QueueCount = controlsToPrint.Count;

            int offsetX = 0;
            int offsetY = 0;
            // Only the first 100 copies are drawn, which bounds the bitmap size.
            int previewCount = controlsToPrint.Count < 100 ? controlsToPrint.Count : 100;
            // With more labels than fit in one row, the height fits (labels / NumberPerRow) + 1
            // rows of height + 20. For example, height 100, 7 labels and 3 per row give
            // 120 * 3 = 360. With one row or less, one row of label height.
            int bmpHeight = previewCount > UserSettings.Instance.NumberPerRow ? (barcodeHeight + 20) * ((previewCount / UserSettings.Instance.NumberPerRow) + 1) : barcodeHeight;
            // Each column reserves the label width plus 10 pixels. For example, width 200 and 3
            // per row give a 630-pixel-wide bitmap.
            Bitmap bmp = new Bitmap((barcodeWidth + 10) * UserSettings.Instance.NumberPerRow, bmpHeight);

            for (int qnty = 0; qnty < previewCount; qnty++)
            {
                foreach (Control cont in controlsToPrint[qnty])
                {
                    if (cont.Visible == true)
                    {
                        cont.BackColor = Color.White;
                        cont.Margin = new Padding(0);
                        int drawPointX = cont.Location.X + offsetX;
                        int drawPointY = cont.Location.Y + offsetY;
                        // Controls larger than the label are clipped to its size, and negative
                        // positions are moved to 0 so drawing starts inside the bitmap.
                        int drawWidth = (cont.Width) > (barcodeWidth) ? (barcodeWidth) : (cont.Width);
                        int drawHeight = (cont.Height) > (barcodeHeight) ? (barcodeHeight) : (cont.Height);
                        cont.DrawToBitmap(bmp, new Rectangle(drawPointX < 0 ? 0 : drawPointX, drawPointY < 0 ? 0 : drawPointY, drawWidth, drawHeight));
                    }
                }
                numPerRowTemp--;
                QueueCount--;
                // Columns advance by width + 5 and rows by height + 10, a little less than the
                // space the bitmap reserves for each.
                offsetX += barcodeWidth + 5;

                if (numPerRowTemp == 0 || QueueCount == 0)
                {
                    numPerRowTemp = UserSettings.Instance.NumberPerRow;
                    offsetX = 0;
                    offsetY += barcodeHeight + 10;
                }
            }

            PrintDocument pd = new PrintDocument();
            // The page takes the bitmap's size, so the single page shows the whole image drawn at
            // its origin.
            pd.DefaultPageSettings.PaperSize = new PaperSize("Paper", bmp.Width, bmp.Height);
            pd.PrintPage += (PrintPageSender, pe) =>
            {
                pe.Graphics.DrawImage(bmp, 0, 0);
            };



            PrintPreviewDialog pp = new PrintPreviewDialog() { Document = pd };
            pp.WindowState = FormWindowState.Maximized;
            pp.PrintPreviewControl.Zoom = 1;
            // Disable print button: the first item of the dialog's ToolStrip, or of its ToolBar under Mono.
            foreach (Control bar in pp.Controls)
            {
                if (bar is ToolStrip strip)
                    strip.Items[0].Enabled = false;
                if (bar is ToolBar toolBar)
                    toolBar.Buttons[0].Enabled = false;
            }


            // ShowDialog blocks until the preview closes; only then are the dialog, document and
            // bitmap disposed and the labels scaled back up.
            pp.ShowDialog();
            pp.Dispose();
            pd.Dispose();
            bmp.Dispose();

            //Revert Label because scaled down.
            foreach (BarcodeLabelVM model in BarcodeLabelList)
            {
                ExtensionMethods.ScaleLabelModelListUp(model, model.LabelControlList);
            }
        }
    }
}
