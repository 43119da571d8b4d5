/*
 * Product holds the data for one product label. The parameterless constructor fills it with fixed
 * sample values. The five-argument constructor fills a few fields from its arguments. The (wid,
 * branch) constructor starts from the sample values and then loads one product for one branch. It
 * reads the in-memory ProductsController.Products when UserSettings.UseWebApi is set, and
 * otherwise reads the local MySQL tables through MySQLHelper. ProductSearch is a separate flat
 * shape with a few product fields.
 */
using System;
using System.Data;
using BarcodePrinter.Helpers;
using BarcodePrinter.Repositories;

namespace BarcodePrinter.Models
{
    public class Product
    {
        public long ProductId { get; set; }
        public String SystemBarcode { get; set; }
        public String ClientBarcode { get; set; }
        public String PackageBarcode { get; set; }
        public String ProductName { get; set; }
        public String ChineseName { get; set; }
        public String StockNumber { get; set; }
        public Decimal PurchasePrice { get; set; }
        public Decimal SellingPrice { get; set; }
        public Decimal WholesalePrice { get; set; }
        public Decimal BigQuantity { get; set; }
        public Decimal PackagePurchasePrice { get; set; }
        public Decimal PackageSellingPrice { get; set; }
        public Decimal PackageWholesalePrice { get; set; }
        public Decimal PackageQuantity { get; set; }
        public Decimal PromotionPrice { get; set; }
        public Decimal PromotionQuantity { get; set; }
        public String CurrentDate { get; set; }
        public String ReceivedDate { get; set; }
        public String BranchCode { get; set; }
        public String DepartmentCode { get; set; }
        public String DepartmentName { get; set; }
        public String CategoryCode { get; set; }
        public String SupplierCode { get; set; }
        public Boolean HasPackage { get; set; }
        public String Description { get; set; }

        /// <summary>
        /// Gives a product filled with the sample values from LoadDefaults.
        /// </summary>
        public Product()
        {
            LoadDefaults();
        }

        /// <summary>
        /// Does not call LoadDefaults, so any field not set here, such as ChineseName or the dates,
        /// stays null or zero. The one price goes to all three price fields, the barcode goes to
        /// both the system and client barcode, _otherInfo is stored as CategoryCode, and ProductId
        /// is fixed at 1.
        /// </summary>
        public Product(String _productName, String _branchCode, Decimal _price, String _barcode, String _otherInfo)
        {
            ProductId = 1;
            ProductName = _productName;
            BranchCode = _branchCode;
            SellingPrice = _price;
            WholesalePrice = _price;
            PurchasePrice = _price;
            SystemBarcode = _barcode;
            ClientBarcode = _barcode;
            CategoryCode = _otherInfo;            
            HasPackage = false;
            PromotionPrice = 0.00M;
            PromotionQuantity = 0;
        }

        /// <summary>
        /// Sample values. BranchCode comes from ApiSyncSettings, CurrentDate is this month as
        /// two-digit month "/" two-digit year, and ReceivedDate "00/00" stands for no known
        /// receipt.
        /// </summary>
        private void LoadDefaults()
        {
            this.ProductId = 0;
            this.ProductName = "Product Name";
            this.BranchCode = ApiSyncSettings.BranchCode;
            this.ChineseName = "产品名称";
            this.SellingPrice = 1000.00M;
            this.WholesalePrice = 800.00M;
            this.PurchasePrice = 500.00M;
            this.SupplierCode = "1017";
            this.DepartmentCode = "0000";
            this.CategoryCode = "AAAKAA";
            this.SystemBarcode = "170000000001";
            this.ClientBarcode = "270000000001";
            this.PackageBarcode = "170300000001";
            this.CurrentDate = DateTime.Now.ToString("MM/yy");
            this.ReceivedDate = "00/00";
            this.HasPackage = false;
            this.PromotionPrice = 0.00M;
            this.PromotionQuantity = 0;
        }

        /// <summary>
        /// Defaults are loaded first and the branch code is applied at once. A wid of 0 therefore
        /// returns the sample product for that branch. Otherwise ProductId is set to wid before
        /// either source is read.
        /// </summary>
        public Product(Int64 wid, Branch branch)
        {
            LoadDefaults();
            BranchCode = branch.BranchCode;
            if (wid == 0) return;

            Int64 branch_id = branch.BranchId;
            ProductId = wid;

            // In the web API branch, fields are copied from the cached product under wid.
            // Department and category codes keep their defaults when the cached value is null or
            // empty, but the supplier code is copied as is. CurrentDate is reset to this month.
            // Promotion values are not copied and stay 0.
            if (UserSettings.UseWebApi)
            {
                var product = ProductsController.Products[wid];
                this.SystemBarcode = product.SystemBarcode;
                this.ClientBarcode = product.ClientBarcode;
                this.PackageBarcode = product.PackageBarcode;
                this.ProductName = product.ProductName;
                this.ChineseName = product.ChineseName;
                this.StockNumber = product.StockNumber;
                this.PurchasePrice = product.PurchasePrice;
                this.SellingPrice = product.SellingPrice;
                this.WholesalePrice = product.WholesalePrice;
                this.BigQuantity = product.BigQuantity;
                this.PackagePurchasePrice = product.PackagePurchasePrice;
                this.PackageSellingPrice = product.PackageSellingPrice;
                this.PackageWholesalePrice = product.PackageWholesalePrice;
                this.PackageQuantity = product.PackageQuantity;
                this.CurrentDate = product.CurrentDate;
                this.ReceivedDate = product.ReceivedDate;
                this.DepartmentName = product.DepartmentName;

                this.DepartmentCode = String.IsNullOrEmpty(product.DepartmentCode) ? this.DepartmentCode : product.DepartmentCode;
                this.CategoryCode = String.IsNullOrEmpty(product.CategoryCode) ? this.CategoryCode : product.CategoryCode;
                this.SupplierCode = product.SupplierCode;

                this.HasPackage = product.HasPackage;
                this.BranchCode = branch.BranchCode;
                this.CurrentDate = DateTime.Now.ToString("MM/yy");
                this.Description = product.Description;
                return;
            }

            #region LocalConnection
            // The ids are Int64 values joined straight into the text. Barcodes are cut to 18
            // characters, and branch prices default to 0 when the branch has no branchprice row.
            // Department, category and supplier codes become exactly four characters: shorter ones
            // are left-padded with zeros and longer ones keep their last four, so "7" gives "0007"
            // and "AB12345" gives "2345". Subquery O takes the latest shown, status-1 purchase
            // receipt of this product at this branch. A row comes back only when the branch exists
            // and the product has show = 1 and status = 1.
            String sql = @"SELECT
                    P.`wid` AS 'Id',
                    SUBSTRING(P.`barcode`,1, 18) AS 'barcode',
                    P.`clientbarcode` AS 'clientbarcode', 
                    SUBSTRING(P.`packbarcode`, 1, 18) AS 'packagebarcode', 
                    COALESCE(BP.`purchaseprice`, 0) AS 'purchaseprice',
                    COALESCE(BP.`sellingprice`, 0) AS 'sellingprice',
                    COALESCE(BP.`wholesaleprice`, 0) AS 'wholesaleprice',
                    P.`bigqty`,
                    COALESCE(BP.`packagepurchaseprice`, 0) AS 'packagepurchaseprice',
                    COALESCE(BP.`packagesellingprice`, 0) AS 'packagesellingprice',
                    COALESCE(BP.`packagewholesaleprice`, 0) AS 'packagewholesaleprice',
                    COALESCE(BP.`packageqty`, 0) AS 'packageqty',
                    COALESCE(BP.`ispackage`, 0) AS 'ispackage',
                    P.`stockno`,
                    P.`product`,
                    P.`chinesename`,
                    DATE_FORMAT(NOW(),'%m%y') AS 'currentdate',
                    COALESCE(`lastdate`, '0000') AS 'receiveddate',
                    DP.`name` AS 'departmentname',
                    IF(LENGTH(DP.`code`) < 4, LPAD(DP.`code`,4,'0'), SUBSTRING(DP.`code`,-4)) AS 'departmentcode',
                    IF(LENGTH(C.`code`) < 4, LPAD(C.`code`,4,'0'), SUBSTRING(C.`code`,-4)) AS 'categorycode',
                    IF(LENGTH(S.`suppliercode`) < 4, LPAD(S.`suppliercode`, 4, '0'), SUBSTRING(S.`suppliercode`, -4)) AS 'suppliercode',
                    IF(LENGTH(COALESCE(O.`suppliercode`, S.`suppliercode`)) < 4, LPAD(COALESCE(O.`suppliercode`, S.`suppliercode`), 4, '0'), SUBSTRING(COALESCE(O.`suppliercode`, S.`suppliercode`), -4)) AS 'suppliermodecode'
                FROM
                    `branch` AS B,
                    `product` AS P
                LEFT JOIN `branchprice` AS BP ON BP.`productid` = P.`wid`
                     AND BP.`branchid` = " + branch_id + @"
                LEFT JOIN
                (
                    SELECT D.`productid`, H.`receivedate` AS 'lastdate',
                        S.`suppliercode`
                    FROM `purchasereceivedetail` AS D, `purchasereceivehead` AS H
                    LEFT JOIN `supplier` AS S ON S.`wid` = H.`supplierid`
                    WHERE H.`wid` = D.`headid` AND H.`show` = 1 AND H.`status` = 1
                        AND H.`branchid` = " + branch_id + @"
                        AND D.`productid` = " + ProductId + @"
                    ORDER BY H.`receivedate` DESC
                    LIMIT 1
                ) AS O ON O.`productid` = P.`wid`
                LEFT JOIN `department` AS DP ON DP.`wid` = P.`departmentid`
                LEFT JOIN `category` AS C ON C.`wid` = P.`categoryid`
                LEFT JOIN `supplier` AS S ON S.`wid` = P.`supplierid`
                WHERE
                    P.`show` = 1
                    AND P.`status` = 1 
                    AND B.`wid` = " + branch_id + @"
                    AND P.`wid` = " + ProductId;
            DataTable dataTable = MySQLHelper.GetDataTable(sql);
            // With no row, the object keeps the sample values but carries ProductId = wid and the
            // branch's code.
            if(dataTable.Rows.Count > 0)
            {
                DataRow row = dataTable.Rows[0];
                this.SystemBarcode = row["barcode"].ToString();
                this.ClientBarcode = row["clientbarcode"].ToString();
                this.PackageBarcode = row["packagebarcode"].ToString();
                this.ProductName = row["product"].ToString();
                this.ChineseName = row["chinesename"].ToString();
                this.StockNumber = row["stockno"].ToString();
                this.PurchasePrice = Convert.ToDecimal(row["purchaseprice"]);
                this.SellingPrice = Convert.ToDecimal(row["sellingprice"]);
                this.WholesalePrice = Convert.ToDecimal(row["wholesaleprice"]);
                this.BigQuantity = Convert.ToDecimal(row["bigqty"]);
                this.PackagePurchasePrice = Convert.ToDecimal(row["packagepurchaseprice"]);
                this.PackageSellingPrice = Convert.ToDecimal(row["packagesellingprice"]);
                this.PackageWholesalePrice = Convert.ToDecimal(row["packagewholesaleprice"]);
                this.PackageQuantity = Convert.ToDecimal(row["packageqty"]);
                // CurrentDate comes from the local clock, not from the query's currentdate column.
                this.CurrentDate = DateTime.Now.ToString("MM/yy");
                // With no receipt the column is '0000', which does not parse, so ReceivedDate
                // becomes "00/00". A parsed date gives two-digit month "/" two-digit year.
                this.ReceivedDate = DateTime.TryParse(row["receiveddate"].ToString(), out DateTime received) ? received.ToString("MM/yy") : "00/00";
                this.DepartmentName = row["departmentname"].ToString();
                this.DepartmentCode = row["departmentcode"].ToString();
                this.CategoryCode = row["categorycode"].ToString();
                this.SupplierCode = row["suppliercode"].ToString();
                // Only the text "1" counts as a package.
                this.HasPackage = row["ispackage"].ToString() == "1";

                // Takes the promotion with the smallest quantity of at least 1 for this product
                // and branch, with quantity and price truncated to two decimals.
                sql = @"SELECT 
                                    TRUNCATE(`qty`, 2) AS 'qty', 
                                    TRUNCATE(`price`, 2) AS 'price' 
                                FROM `promoqty`
	                                WHERE `productid` = " + this.ProductId + @"
	                                    AND `forbranchid` = " + branch_id + @"
	                                    AND `show` = 1
	                                    AND `qty` >= 1
                                    ORDER BY `qty`
                                    LIMIT 1";

                DataTable promoTable = MySQLHelper.GetDataTable(sql);
                if(promoTable.Rows.Count > 0)
                {
                    this.PromotionPrice = Convert.ToDecimal(promoTable.Rows[0]["price"]);
                    // Convert.ToInt32 rounds to the nearest whole number, with ties going to the
                    // even number, so a quantity of 2.5 becomes 2.
                    this.PromotionQuantity = Convert.ToInt32(promoTable.Rows[0]["qty"]);
                }
            }
            #endregion
        }
    }

    /// <summary>
    /// A plain property bag of product fields. The DisplayName attributes give the captions that
    /// component-model binding shows for those two properties.
    /// </summary>
    public class ProductSearch
    {
        private Int64 _wid;
        private String _barcode;
        private String _clientbarcode;
        private String _product;
        private String _description;
        private String _chinesename;
        private Decimal _cost;
        private Decimal _sellingprice;
        private Int32 _bigquantity;
        private String _stock_no;

        [System.ComponentModel.DisplayName("Big Quantity")]
        public Int32 BigQuantity
        {
            get { return _bigquantity; }
            set { _bigquantity = value; }
        }
        [System.ComponentModel.DisplayName("Selling Price")]
        public Decimal SellingPrice
        {
            get { return _sellingprice; }
            set { _sellingprice = value; }
        }
        public Decimal Cost
        {
            get { return _cost; }
            set { _cost = value; }
        }
        public String ChineseName
        {
            get { return _chinesename; }
            set { _chinesename = value; }
        }
        public String Description
        {
            get { return _description; }
            set { _description = value; }
        }
        public String Product
        {
            get { return _product; }
            set { _product = value; }
        }
        public String Barcode
        {
            get { return _barcode; }
            set { _barcode = value; }
        }
        public Int64 Wid
        {
            get { return _wid; }
            set { _wid = value; }
        }
        public String StockNo
        {
            get { return _stock_no; }
            set { _stock_no = value; }
        }

        public ProductSearch()
        {

        }
    }
}
