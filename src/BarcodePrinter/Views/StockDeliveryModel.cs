/*
 * Holds one stock-delivery row with the same three string fields and labels as PurchaseOrderModel,
 * and no validation, so null values and any date text are stored as given.
 */
using System.ComponentModel;

namespace BarcodePrinter.Views
{
    public class StockDeliveryModel : IModel
    {
        private string _drNo;
        private string _dateCreated;
        private string _sheetNo;

        [DisplayName("Invoice No.")]
        public string DRNo
        {
            get { return _drNo; }
            set { _drNo = value; }
        }

        /// <summary>
        /// DateCreated stays a string, so sorting or comparing it is by text, not by date; the
        /// "Order Date" label applies only where DisplayName is read.
        /// </summary>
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
