/*
 * View model for one barcode label. Setting Product or toggling IsPackageSelected recomputes
 * price, name, branch code, extra-information line, barcode data and memo from the product and
 * UserSettings. Each changed value raises PropertyChanged. Changing Branch updates the global sync
 * branch in ApiSyncSettings. In web API mode it also refreshes the current product through
 * ProductsController before reassigning it, which cascades through the Product setter. The price
 * text is truncated and formatted, then paired with a second price (wholesale or promotion) laid
 * out against a 19-character width. The constructor sets Branch first, so a Product exists before
 * any derived value is read.
 */
using BarcodePrinter.Enums;
using BarcodePrinter.Helpers;
using BarcodePrinter.Models;
using BarcodePrinter.Repositories;
using System;
using System.ComponentModel;
using System.Linq;
using System.Linq.Expressions;
using System.Windows.Forms;

namespace BarcodePrinter.ViewModels
{
    public class LabelTextVM : INotifyPropertyChanged
    {
        /// <summary>
        /// Backing field; some helpers read it directly and others go through the property, and
        /// both see the same object.
        /// </summary>
        Product product;
        public Product Product
        {
            get
            {
                return product;
            }
            set
            {
                // This is a reference comparison, so reassigning the same instance after editing
                // it recomputes nothing.
                if (product == value)
                    return;
                product = value;

                // These derived values read the product field, so it has to be assigned before
                // they run. A null value would throw on the BranchCode read below. ProductPrice is
                // rebuilt even when the price text is unchanged, as the second price may differ.
                EditableProductPrice = DisplayPrice();
                ProductPrice = EditableProductPrice;
                ProductName = ProductDisplayName();
                BranchCode = value.BranchCode;
                OtherInformation = GenerateOtherInformation();
                Data = BarcodeData();
                Memo = DisplayMemo();
                OnPropertyChanged(() => Product);
            }
        }


        /// <summary>
        /// Stores the formatted label text, not the number that was passed in.
        /// </summary>
        string productPrice;
        public string ProductPrice
        {
            get
            {
                return productPrice;
            }
            set
            {
                // The raw text being assigned is compared with the stored formatted text. The two
                // seldom match, so formatting usually reruns.
                if (productPrice == value)
                    return;

                // Text that does not parse leaves 0, so the label shows a zero price with the
                // currency symbol.
                decimal newPrice = 0;
                decimal.TryParse(value, out newPrice);

                var newPriceString = "";
                // Prices of 10000 or more are floored and shown without decimals, so 12345.67
                // becomes "12,345". Smaller prices are truncated to two places, so 9.999 gives
                // 9.99 rather than rounding up to 10.00.
                if (newPrice >= 10000)
                    newPriceString = UserSettings.Instance.PriceCurrency + string.Format("{0:n0}", Math.Floor(newPrice));
                else
                {
                    newPrice = Math.Truncate(newPrice * 100) / 100;
                    newPriceString = UserSettings.Instance.PriceCurrency + string.Format("{0:n}", newPrice);
                }

                var multiplePrice = DisplayMultiplePrice();

                if (multiplePrice.Length != 0)
                {
                    // lenCount is the space left in 19 characters, and PadRight pads the main
                    // price up to that total width. For example, "$5.00" and "$4.00" give lenCount
                    // 9, producing "$5.00" plus four spaces, a space and "$4.00". The clamp to 0
                    // is needed because PadRight throws on a negative width.
                    var originalPriceMaxLen = 19;
                    var lenCount = originalPriceMaxLen - (newPriceString.Length + multiplePrice.Length);
                    if (lenCount < 0)
                        lenCount = 0;

                    productPrice = $"{newPriceString.PadRight(lenCount, ' ')} {multiplePrice}";
                }
                else
                    productPrice = newPriceString;

                OnPropertyChanged(() => ProductPrice);
            }
        }

        /// <summary>
        /// Holds the price text as entered; assigning it also reformats ProductPrice through that
        /// setter.
        /// </summary>
        string editableProductPrice;
        public string EditableProductPrice
        {
            get { return editableProductPrice; }
            set
            {
                if (editableProductPrice == value)
                    return;
                editableProductPrice = value;
                ProductPrice = value;
                OnPropertyChanged(() => EditableProductPrice);
            }
        }

        string productName;
        public string ProductName
        {
            get
            {
                return productName;
            }
            set
            {
                if (productName == value)
                    return;

                productName = value;

                OnPropertyChanged(() => ProductName);
            }
        }

        string branchCode;
        public string BranchCode
        {
            get
            {
                return branchCode;
            }
            set
            {
                if (branchCode == value)
                    return;

                branchCode = value;

                OnPropertyChanged(() => BranchCode);
            }
        }

        string otherInformation;
        public string OtherInformation
        {
            get
            {
                return otherInformation;
            }
            set
            {
                if (otherInformation == value)
                    return;

                otherInformation = value;

                OnPropertyChanged(() => OtherInformation);
            }
        }

        string data;
        public string Data
        {
            get
            {
                // An EAN-13 value of 13 characters is cut to 12, dropping the check digit
                // position. The getter repeats the cut in case BarcodeType changed after the value
                // was stored.
                if (data.Length == 13 && UserSettings.Instance.BarcodeType == Enums.BarcodeTypes.EAN13)
                    return data.Substring(0, 12);
                else
                    return data;
            }
            set
            {
                if (data == value)
                    return;

                data = (value.Length == 13 && UserSettings.Instance.BarcodeType == Enums.BarcodeTypes.EAN13) ? value.Substring(0, 12) : value;

                OnPropertyChanged(() => Data);
            }
        }

        string memo;
        public string Memo
        {
            get
            {
                return memo;
            }
            set
            {
                if (memo == value)
                    return;

                memo = value;

                OnPropertyChanged(() => Memo);
            }
        }

        bool isPackageSelected;
        public bool IsPackageSelected
        {
            get
            {
                return isPackageSelected;
            }
            set
            {
                if (isPackageSelected == value)
                    return;

                isPackageSelected = value;
                // ProductPrice is set straight from DisplayPrice here, so EditableProductPrice
                // keeps the text it had before the toggle.
                ProductPrice = DisplayPrice();
                OtherInformation = GenerateOtherInformation();
                Memo = DisplayMemo();
                Data = BarcodeData();
                OnPropertyChanged(() => IsPackageSelected);
            }
        }

        Branch branch;
        public Branch Branch
        {
            get
            {
                return branch;
            }
            set
            {
                // The first assignment always proceeds because branch starts null; later ones are
                // skipped when the BranchId is unchanged.
                if (branch != null && branch.BranchId == value.BranchId)
                    return;

                branch = value;

                if (UserSettings.UseWebApi)
                {
                    // The global branch id and code are updated before the refresh. GetUpdatedData
                    // and ProductsController.Add then work against the new branch.
                    ApiSyncSettings.SyncBranch_ID = branch.BranchId;
                    ApiSyncSettings.BranchCode = branch.BranchCode;
                    if (Product != null && Product.ProductId != 0)
                        ProductsController.GetUpdatedData(Product);
                    // Reads the refreshed entry back from the shared cache; being another
                    // instance, it passes the Product setter's reference check and rebuilds every
                    // derived value.
                    Product = (Product != null && Product.ProductId != 0) ? ProductsController.Products[Product.ProductId] : new Product(0, value);
                }
                else
                    Product = (Product != null) ? new Product(Product.ProductId, branch) : new Product(0, branch);

                OnPropertyChanged(() => Branch);
            }
        }

        /// <summary>
        /// When false, the second price and the memo headings are never produced.
        /// </summary>
        bool promoQtyCompatible;
        public LabelTextVM(bool _promoQtyCompatible)
        {
            promoQtyCompatible = _promoQtyCompatible;
            Branch = UserSettings.UseWebApi ? new Branch((int)ApiSyncSettings.SyncBranch_ID) : new Branch(UserSettings.Instance.BranchID);
            // Copies into the global settings the branch code of the product that the Branch
            // setter created.
            ApiSyncSettings.BranchCode = BranchCode;
        }

        public void Update(Product Product)
        {
            this.Product = Product;
        }

        public string DisplayPrice()
        {
            decimal Price = 0;

            switch (UserSettings.Instance.PrintedPriceType)
            {
                case Enums.PriceType.SellingPrice:
                    Price = IsPackageSelected ? Product.PackageSellingPrice : Product.SellingPrice;
                    break;
                case Enums.PriceType.PurchasePrice:
                    Price = IsPackageSelected ? Product.PackagePurchasePrice : Product.PurchasePrice;
                    break;
                case Enums.PriceType.WholeSalePrice:
                    Price = IsPackageSelected ? Product.PackageWholesalePrice : Product.WholesalePrice;
                    break;
                default:
                    Price = Product.SellingPrice;
                    break;
            }

            // The "n" format uses the current culture's default decimals; ProductPrice later
            // parses this text again.
            return string.Format("{0:n}", Price);
        }

        public string DisplayMultiplePrice()
        {
            //first priority get from whole sale | wholesale > promo
            if (promoQtyCompatible && UserSettings.Instance.DisplayWholeSalePrice)
            {
                var wholeSalePriceString = "";

                // Wholesale takes precedence over promotion whenever both would apply.
                var wholeSalePrice = IsPackageSelected ? product.PackageWholesalePrice : Product.WholesalePrice;

                // Amounts above 9999 drop decimals, so 12000 becomes "12,000" while 850.5 becomes
                // "850.50".
                if (wholeSalePrice > 9999)
                {
                    wholeSalePriceString = string.Format("{0:n0}", wholeSalePrice);
                }
                else
                {
                    wholeSalePriceString = string.Format("{0:n}", wholeSalePrice);
                }

                // Only the first character is compared with PriceCurrency, and the symbol is added
                // unless the text already begins with it.
                var currencySymbol = (wholeSalePriceString.Substring(0, 1) != UserSettings.Instance.PriceCurrency) ? UserSettings.Instance.PriceCurrency : "";

                return $"{currencySymbol}{wholeSalePriceString}";
            }
            //second priority get from Promotion Quantity
            else if (Product.PromotionQuantity > 0 && promoQtyCompatible)
            {
                var promoQtyString = "";
                // With WholeSalePriceXQuantity set, the label shows the total for the promotion
                // quantity; for example, 3 at 2.50 gives 7.50.
                var promoPrice = (UserSettings.Instance.WholeSalePriceXQuantity) ? (Product.PromotionPrice * Product.PromotionQuantity) : Product.PromotionPrice;

                if (promoPrice > 9999)
                {
                    promoQtyString = string.Format("{0:n0}", promoPrice);
                }
                else
                {
                    promoQtyString = string.Format("{0:n}", promoPrice);
                }

                var currencySymbol = (promoQtyString.Substring(0, 1) != UserSettings.Instance.PriceCurrency) ? UserSettings.Instance.PriceCurrency : "";

                return $"{currencySymbol}{promoQtyString}";
            }

            return string.Empty;
        }

        public string ProductDisplayName()
        {
            string productName;
            switch (UserSettings.Instance.ProductDisplayName)
            {
                case Enums.ProductDispayName.ProductName:
                    productName = Product.ProductName;
                    break;
                case Enums.ProductDispayName.ChineseName:
                    productName = Product.ChineseName;
                    break;
                case Enums.ProductDispayName.Both:
                    productName = Product.ProductName + "  " + Product.ChineseName;
                    break;
                default:
                    productName = Product.ProductName;
                    break;
            }
            return productName;
        }

        public string DisplayMemo()
        {
            //first priority get from whole sale | wholesale > promo
            if (promoQtyCompatible && UserSettings.Instance.DisplayWholeSalePrice)
            {
                // "RP" padded to 20 characters, then a space and the heading, lines the headings
                // up over the two prices on the price line.
                return $"{"RP".PadRight(20)} WSP";
            }
            //second priority get from Promotion Quantity
            else if (Product.PromotionQuantity > 0 && promoQtyCompatible)
            {
                var checkMemo = UserSettings.Instance.WholeSalePriceMemo ? "WSP" : "UP";
                return $"{"RP".PadRight(20)} {checkMemo}";
            }

            return "";
        }

        public string GenerateOtherInformation()
        {
            // Product id 1 returns only its CategoryCode and ignores every display setting.
            if (product.ProductId == 1)
                return product.CategoryCode;

            string branchPrefix = UserSettings.Instance.DisplayBranchPrefix ? Branch.BranchPrefix.ToString() : "";
            var productDisplayDateString = "";

            // Any other date setting leaves the date part empty.
            switch (UserSettings.Instance.ProductDisplayDate)
            {
                case ProductDisplayDate.CurrentDate:
                    productDisplayDateString = Product.CurrentDate;
                    break;
                case ProductDisplayDate.ReceivedDate:
                    productDisplayDateString = Product.ReceivedDate;
                    break;
            }
            string departmentCode = UserSettings.Instance.DisplayDepartmentCode ? Product.DepartmentCode : "";
            string supplierCode = UserSettings.Instance.DisplaySupplierCode ? Product.SupplierCode : "";

            string otherInfoString = "";

            switch (UserSettings.Instance.OtherInfoPriceType)
            {
                case Enums.PriceType.PurchasePrice:
                    otherInfoString = IsPackageSelected ? Product.PackagePurchasePrice.ToString("N2") : Product.PurchasePrice.ToString("N2");
                    break;
                case Enums.PriceType.WholeSalePrice:
                    otherInfoString = IsPackageSelected ? product.PackageWholesalePrice.ToString("N2") : Product.WholesalePrice.ToString("N2");
                    break;
                case Enums.PriceType.SellingPrice:
                    otherInfoString = IsPackageSelected ? product.PackageSellingPrice.ToString("N2") : Product.SellingPrice.ToString("N2");
                    break;
            }

            // ConvertPrice is applied only when the price is displayed; the formatted text comes
            // from the OtherInfoPriceType switch above.
            string productPrice = UserSettings.Instance.DisplayOtherInfoPrice ? Utilities.ConvertPrice(otherInfoString) : "";

            // The "f0" format rounds the wholesale price to a whole number.
            string wholeSalePrice = UserSettings.Instance.DisplayOtherInfoWholeSalePrice ? (IsPackageSelected ? $"{product.PackageWholesalePrice:f0}" : $"{Product.WholesalePrice:f0}") : "";

            // Parts are joined by single spaces, and empty parts leave runs of spaces inside. Trim
            // only strips the ends, so a lone department code "D1" ends up as "D1".
            var displayOtherInfoString = UserSettings.Instance.DisplayOtherInfo ? $"{branchPrefix}{productDisplayDateString} {departmentCode} {supplierCode} {productPrice} {wholeSalePrice}" : string.Empty;

            return displayOtherInfoString.Trim();
        }

        public string BarcodeData()
        {
            string barcodeData = "";
            // With a package selected, PackageBarcode is used for both data types; any other data
            // type yields an empty string.
            switch (UserSettings.Instance.BarcodeDataType)
            {
                case Enums.BarcodeDataType.SystemBarcode:
                    barcodeData = IsPackageSelected ? Product.PackageBarcode : Product.SystemBarcode;
                    break;
                case Enums.BarcodeDataType.ClientBarcode:
                    barcodeData = IsPackageSelected ? product.PackageBarcode : Product.ClientBarcode;
                    break;
            }

            return barcodeData;
        }

        public event PropertyChangedEventHandler PropertyChanged;


        /// <summary>
        /// The property is named through a lambda that Utilities.Name turns into the string raised
        /// with the event.
        /// </summary>
        protected void OnPropertyChanged(Expression<Func<object>> property)
        {
            var name = Utilities.Name(property);
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }

    }
}
