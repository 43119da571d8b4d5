/*
 * Summary row for a purchase receive found through the web API. RequestTransactionInfo sets all
 * three strings and binds a one-item list of it to the import grid; the DisplayName attributes
 * carry header texts.
 */
using Newtonsoft.Json;
using System;
using System.ComponentModel;

namespace BarcodePrinter.Views
{
    public class PurchaseReceiptModel : IModel
    {
        private String _drNo;
        private String _dateCreated;
        private String _sheetNo;

        [DisplayName("DR No.")]
        public String DRNo
        {
            get
            {
                return _drNo;
            }
            set
            {
                _drNo= value;
            }
        }

        [DisplayName("Date Created")]
        public string DateCreated
        {
            get
            {
                return _dateCreated;
            }
            set
            {
                _dateCreated = value;
            }
        }

        [DisplayName("Sheet No.")]
        public string SheetNo
        {
            get
            {
                return _sheetNo;
            }
            set
            {
                _sheetNo = value;
            }
        }
    }
}
