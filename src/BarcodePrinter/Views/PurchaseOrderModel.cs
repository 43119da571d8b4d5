/*
 * Holds one purchase-order row as three strings behind the IModel interface, with no validation or
 * parsing, so null values and any date format pass through unchanged.
 */
using System.ComponentModel;

namespace BarcodePrinter.Views
{
    public class PurchaseOrderModel : IModel
    {
        private string _drNo;
        private string _dateCreated;
        private string _sheetNo;

        /// <summary>
        /// DisplayName attaches a label that TypeDescriptor-based consumers, such as bound grid
        /// headers, can show in place of the property name; here the DRNo property is labelled
        /// "Invoice No.".
        /// </summary>
        [DisplayName("Invoice No.")]
        public string DRNo
        {
            get { return _drNo; }
            set { _drNo = value; }
        }

        [DisplayName("Order Date")]
        public string DateCreated
        {
            get { return _dateCreated; }
            set { _dateCreated = value; }
        }

        [DisplayName("Sheet No.")]
        public string SheetNo
        {
            get { return _sheetNo; }
            set { _sheetNo = value; }
        }
    }
}
