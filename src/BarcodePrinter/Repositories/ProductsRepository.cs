/*
 * Fetches product records from the POS web API and turns them into a DataTable for display or into
 * Models.Product label records, found by search field, by a caller-built query, by id or by a list
 * of ids. Each method builds a request from APICmdHelper templates, awaits the JSON under one
 * shared cancellation token, and maps each record. In each mapper the first barcode becomes the
 * system barcode, the second the client barcode, and prices and received date are taken for
 * ApiSyncSettings.SyncBranch_ID. The label mappers make two more requests per product for
 * department and supplier codes. Failures and cancellation are swallowed and reported as a null
 * result. Calls share state: products and UpdateCount reflect the latest pull, and GetProductById
 * can show a received date only after a criteria search in the same instance has cached that
 * barcode.
 */
namespace BarcodePrinter.Repositories
{
    using BarcodePrinter.Enums;
    using BarcodePrinter.Helpers;
    using BarcodePrinter.JsonEntities;
    using BarcodePrinter.Models;
    using BarcodePrinter.WebService;
    using Newtonsoft.Json;
    using Newtonsoft.Json.Linq;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using System.Threading;
    using System.Threading.Tasks;
    using System.Windows.Forms;

    /// <summary>
    /// One instance keeps mutable state between calls, so it suits one search at a time: each
    /// search replaces products and UpdateCount, and the barcode date cache only grows.
    /// </summary>
    public class ProductsRepository : SyncRepository
    {
        /// <summary>
        /// Token passed to every request and checked before and after each one; it is assigned once
        /// in the constructor and never replaced.
        /// </summary>
        private CancellationToken Ctx;
        private CancellationTokenSource tknSource;
        /// <summary>
        /// Scratch map from branch id to raw received-date text; the criteria overload of
        /// GetProducts builds a new one per product, and GetProductById reuses this field as its
        /// TryGetValue target.
        /// </summary>
        private Dictionary<long, string> _receivedDateDictionary;
        /// <summary>
        /// Cache from a product's first barcode to its branch-to-date map, written only by the
        /// criteria overload of GetProducts and read by GetProductById; entries are replaced but
        /// never removed.
        /// </summary>
        private Dictionary<string, Dictionary<long, string>> _branchReceivedDateDictionary;
        private int _updateCount;

        public int ProductCount { get; set; }

        public string LastSuccessSyncDateTime { get; set; }

        /// <summary>
        /// Last wrapped response pulled by SearchProduct or either GetProducts overload; each of
        /// those calls replaces it, while GetSelectedProducts leaves it as it was.
        /// </summary>
        public RootObject<ProductJson> products { get; set; }

        /// <summary>
        /// Record count of the latest successful response; a failed or cancelled call leaves the
        /// previous value in place.
        /// </summary>
        public int UpdateCount
        {
            get { return _updateCount; }
            private set { _updateCount = value; }
        }

        /// <summary>
        /// Creates the token source whose token every call shares and an empty barcode cache;
        /// _receivedDateDictionary stays null until a call assigns it.
        /// </summary>
        public ProductsRepository()
        {
            ProductCount = 0;
            products = new RootObject<ProductJson>();

            tknSource = new CancellationTokenSource();
            Ctx = tknSource.Token;
            _branchReceivedDateDictionary = new Dictionary<string, Dictionary<long, string>>();
        }

        /// <summary>
        /// Returns a DataTable of matching products, or null when the pull failed, was unsuccessful
        /// or anything threw. Each row carries the id, the first barcode in both barcode columns,
        /// the three names and the purchase and selling prices for the sync branch.
        /// </summary>
        public async Task<DataTable> SearchProduct(string criteria, InitialSearchBy searchBy)
        {
            try
            {
                var initialQuery = "";

                // A cancelled token throws here, and the empty OperationCanceledException handler
                // turns that into a null result.
                Ctx.ThrowIfCancellationRequested();

                switch (searchBy)
                {
                    case InitialSearchBy.All:
                        // With empty criteria the plain list template is used. Otherwise the
                        // escaped text is repeated five times so the all-fields template can place
                        // it at indexes 0 to 4, the string array binding as the params object
                        // array. A searchBy value not listed here leaves the query empty.
                        initialQuery = string.IsNullOrEmpty(criteria) ? string.Format(APICmdHelper.product_list, criteria) : string.Format(APICmdHelper.product_search_all, Enumerable.Repeat(Uri.EscapeDataString(criteria), 5).ToArray());
                        break;

                    case InitialSearchBy.ProductName:
                        initialQuery = string.Format(APICmdHelper.product_search_name, Uri.EscapeDataString(criteria));
                        break;

                    case InitialSearchBy.Description:
                        initialQuery = string.Format(APICmdHelper.product_search_desc, Uri.EscapeDataString(criteria));
                        break;

                    case InitialSearchBy.ChineseName:
                        initialQuery = string.Format(APICmdHelper.product_search_chinesename, Uri.EscapeDataString(criteria));
                        break;

                    case InitialSearchBy.StockNo:
                        initialQuery = string.Format(APICmdHelper.product_search_stockno, Uri.EscapeDataString(criteria));
                        break;

                    case InitialSearchBy.Barcode:
                        initialQuery = string.Format(APICmdHelper.product_search_barcodes, Uri.EscapeDataString(criteria));
                        break;
                }

                // just look for the initial result
                products = await PullDataAsync<ProductJson>(initialQuery, Ctx);

                // A null result or cancellation shows the message, and execution still goes on to
                // the success check below, where a null result ends in the catch and yields null.
                if (products == null || Ctx.IsCancellationRequested)
                {
                    MessageBox.Show("Product Not Found!.");
                }

                if (products.isSuccessful && products.values != null)
                {
                    UpdateCount = products.values.data.Count;
                    // A product with no price entry for the sync branch gets null from the ?.
                    // lookup, which Convert.ToDecimal turns into 0, so such rows show 0 instead of
                    // failing.
                    return DataConverter.ToDataTable(products
                        .values
                        .data
                        .Select(pl => new
                        {
                            ProductId = pl.Id,
                            BarCode = pl.Barcodes.data.FirstOrDefault()?.Code,
                            ClientBarCode = pl.Barcodes.data.FirstOrDefault()?.Code,
                            ProctName = pl.Name,
                            Description = pl.Description,
                            ChineseName = pl.Chinese_Name,
                            PurchasePrice = Convert.ToDecimal(pl.Prices.data.FirstOrDefault(b => b.Branch._id == ApiSyncSettings.SyncBranch_ID)?.Purchase_Price),
                            SellingPrice = Convert.ToDecimal(pl.Prices.data.FirstOrDefault(b => b.Branch._id == ApiSyncSettings.SyncBranch_ID)?.selling_price)
                        })
                        .ToList());
                }
            }
            catch (OperationCanceledException) { }
            catch (Exception /*ex*/) { }

            return null;
        }

        /// <summary>
        /// Fetches one product by id and builds a label model from the first element of the
        /// response's values array. Returns null when the response is null, cancellation was
        /// requested, or any step throws, including a response without a values element.
        /// </summary>
        public async Task<Models.Product> GetProductById(string id)
        {
            try
            {
                Ctx.ThrowIfCancellationRequested();

                // get the product
                var product = await POS_WebService.GetAsyncString(string.Format(APICmdHelper.product, id), Ctx);
                // Cancellation that arrives while the request is running returns null without
                // parsing the response.
                if (Ctx.IsCancellationRequested)
                    return null;

                if (product != null)
                {
                    var barcode = "";
                    var clientbarcode1 = "";
                    var clientbarcode2 = "";

                    JObject json = JObject.Parse(product);
                    // Only values[0] is read; any further elements are ignored.
                    var ps = JsonConvert.DeserializeObject<ProductJson>(json["values"][0].ToString());

                    // Barcode positions carry meaning: index 0 is the system barcode and index 1
                    // the client barcode; a shorter list leaves the missing ones as empty strings.
                    if (ps.Barcodes.data.Count > 0)
                        barcode = ps.Barcodes.data[ 0].Code;

                    if (ps.Barcodes.data.Count > 1)
                        clientbarcode1 = ps.Barcodes.data[ 1].Code;

                    if (ps.Barcodes.data.Count > 2)
                        clientbarcode2 = ps.Barcodes.data[ 2].Code;

                    var receivedDate = "";
                    // A date is only known if a criteria search in this instance already returned
                    // a product with the same first barcode; otherwise the label shows 00/00. A
                    // successful lookup also overwrites the _receivedDateDictionary field with the
                    // cached map.
                    if (_branchReceivedDateDictionary.TryGetValue(barcode, out _receivedDateDictionary))
                    {
                        DateTime receivedDateResult;
                        // With no key for the sync branch, FirstOrDefault yields a default pair
                        // whose Value is null, DateTime.TryParse of null fails and 00/00 is
                        // chosen; a parsed date keeps only its two-digit month and year.
                        receivedDate = DateTime.TryParse(_receivedDateDictionary.FirstOrDefault(b => b.Key == ApiSyncSettings.SyncBranch_ID).Value, out receivedDateResult) ? receivedDateResult.Date.ToString("MM/yy") : "00/00" ;
                    }
                    else
                        receivedDate = "00/00";

                    // CurrentDate is the present month and year as MM/yy. DepartmentCode and
                    // SupplierCode each await a separate web request, one after the other, and
                    // either can come back null when its lookup fails.
                    var productTemp = new Models.Product()
                    {
                        ProductId = ps.Id,
                        ChineseName = ps.Chinese_Name,
                        BigQuantity = 0m,
                        CategoryCode = ps.Category._id.ToString(),
                        SystemBarcode = barcode,
                        ClientBarcode = clientbarcode1,
                        CurrentDate = DateTime.Now.ToString("MM/yy"),
                        ProductName = ps.Name,
                        StockNumber = ps.Stock_No,
                        PurchasePrice = Convert.ToDecimal(ps.Prices.data.FirstOrDefault(b => b.Branch._id == ApiSyncSettings.SyncBranch_ID)?.Purchase_Price),
                        SellingPrice = Convert.ToDecimal(ps.Prices.data.FirstOrDefault(b => b.Branch._id == ApiSyncSettings.SyncBranch_ID)?.selling_price),
                        WholesalePrice = Convert.ToDecimal(ps.Prices.data.FirstOrDefault(b => b.Branch._id == ApiSyncSettings.SyncBranch_ID)?.Wholesale_Price),
                        PromotionPrice = 0m,
                        PackagePurchasePrice = 0m,
                        PackageSellingPrice = 0m,
                        PackageWholesalePrice = 0.00m,
                        PackageQuantity = 0m,
                        ReceivedDate = receivedDate,
                        DepartmentName = "",
                        DepartmentCode = await GetCategoryTask(ps.Category._id.ToString()),
                        SupplierCode = await GetSupplierTask(ps.Supplier._id.ToString()),
                        HasPackage = false,
                        Description = ps.Description
                    };

                    return productTemp;
                }
                else if (products == null)
                    return null;
                else if (Ctx.IsCancellationRequested)
                    return null;
            }
            catch (OperationCanceledException) { }
            catch (Exception /*ex*/) { }

            return null;
        }

        /// <summary>
        /// Searches one field or all fields using the configured page size and maps every record to
        /// a label model. Unlike the other mappers it also stores each product's received dates in
        /// the barcode cache that GetProductById reads. Returns null on a null, unsuccessful or
        /// cancelled pull, and on any exception, including one raised while mapping a single
        /// product, which discards the whole list.
        /// </summary>
        public async Task<List<Models.Product>> GetProducts(string criteria, InitialSearchBy searchBy)
        {
            try
            {

                string query = "";

                Ctx.ThrowIfCancellationRequested();
                // The text goes into the query string, so &, # and spaces stay part of it.
                criteria = Uri.EscapeDataString(criteria);

                switch (searchBy)
                {
                    case InitialSearchBy.All:
                        // Every {0} takes the same escaped text, so criteria a b becomes
                        // name=a%20b&description=a%20b&chinese_name=a%20b&stock_no=a%20b&barcode=a%20b.
                        string queryString = "name={0}&description={0}&chinese_name={0}&stock_no={0}&barcode={0}";

                        // The filter is the template's first format argument and
                        // ApiSyncSettings.ItemsPerPage its second; a searchBy value not listed
                        // here leaves the query empty.
                        query = string.Format(APICmdHelper.barcode_printer, string.Format(queryString, criteria), ApiSyncSettings.ItemsPerPage);
                        break;

                    case InitialSearchBy.ProductName:
                        query = string.Format(APICmdHelper.barcode_printer, "name=" + criteria, ApiSyncSettings.ItemsPerPage);
                        break;

                    case InitialSearchBy.Description:
                        query = string.Format(APICmdHelper.barcode_printer, "description=" + criteria, ApiSyncSettings.ItemsPerPage);
                        break;

                    case InitialSearchBy.ChineseName:
                    query = string.Format(APICmdHelper.barcode_printer, "chinese_name=" + criteria, ApiSyncSettings.ItemsPerPage);
                        break;

                    case InitialSearchBy.StockNo:
                        query = string.Format(APICmdHelper.barcode_printer, "stock_no=" + criteria, ApiSyncSettings.ItemsPerPage);
                        break;

                    case InitialSearchBy.Barcode:
                        query = string.Format(APICmdHelper.barcode_printer, "barcode=" + criteria, ApiSyncSettings.ItemsPerPage);
                        break;
                }

                // get the product
                products = await PullDataAsync<ProductJson>(query, Ctx);

                if (products == null || Ctx.IsCancellationRequested)
                    return null;
                
                
                if (products.isSuccessful && products.values != null)
                {
                    // Set before mapping, so it reflects the records received even when mapping
                    // then throws and the method returns null.
                    UpdateCount = products.values.data.Count;
                    var productList = products.values.data;

                    var barcode = "";
                    var clientbarcode1 = "";
                    var clientbarcode2 = "";

                    var pList = new List<Models.Product>();
                    if (productList != null)
                    {
                        foreach (var ps in productList)
                        {
                            // Store received dates
                            _receivedDateDictionary = new Dictionary<long, string>();
                            foreach (var rec in ps.ReceivedDates)
                            {
                                // Looking up by rec.Branch finds the first entry for that branch,
                                // so a second entry for the same branch keeps the first date.
                                var recDate = ps.ReceivedDates.FirstOrDefault(b => b.Branch == rec.Branch).Received_Date;
                                _receivedDateDictionary[rec.Branch] = recDate;
                            }

                            // Reset for each product so one with fewer barcodes does not inherit
                            // codes from the product before it.
                            barcode = "";
                            clientbarcode1 = "";
                            clientbarcode2 = "";
                            if (ps.Barcodes.data.Count > 0)
                                barcode = ps.Barcodes.data[ 0].Code;

                            if (ps.Barcodes.data.Count > 1)
                                clientbarcode1 = ps.Barcodes.data[ 1].Code;

                            if (ps.Barcodes.data.Count > 2)
                                clientbarcode2 = ps.Barcodes.data[ 2].Code;

                            // Keyed by the first barcode ("" when there is none); a barcode
                            // stored by an earlier search in this instance gets the new dates.
                            _branchReceivedDateDictionary[barcode] = _receivedDateDictionary;

                            // The label's ReceivedDate comes from this product's own first entry
                            // for the sync branch, not from the cache; no such entry or text that
                            // does not parse gives 00/00. BranchCode is copied from
                            // ApiSyncSettings.
                            var productTemp = new Models.Product()
                            {
                                ProductId = ps.Id,
                                ChineseName = ps.Chinese_Name,
                                BigQuantity = 0m,
                                CategoryCode = ps.Category._id.ToString(),
                                SystemBarcode = barcode,
                                ClientBarcode = clientbarcode1,
                                CurrentDate = DateTime.Now.ToString("MM/yy"),
                                ProductName = ps.Name,
                                StockNumber = ps.Stock_No,
                                PurchasePrice = Convert.ToDecimal(ps.Prices.data.FirstOrDefault(b => b.Branch._id == ApiSyncSettings.SyncBranch_ID)?.Purchase_Price),
                                SellingPrice = Convert.ToDecimal(ps.Prices.data.FirstOrDefault(b => b.Branch._id == ApiSyncSettings.SyncBranch_ID)?.selling_price),
                                WholesalePrice = Convert.ToDecimal(ps.Prices.data.FirstOrDefault(b => b.Branch._id == ApiSyncSettings.SyncBranch_ID)?.Wholesale_Price),
                                PromotionPrice = 0m,
                                PackageSellingPrice = 0m,
                                PackageWholesalePrice = 0.00m,
                                PackageQuantity = 0m,
                                ReceivedDate = DateTime.TryParse(ps.ReceivedDates.FirstOrDefault(b => b.Branch == ApiSyncSettings.SyncBranch_ID)?.Received_Date, out var receivedDateResult) ? receivedDateResult.ToString("MM/yy") : "00/00",
                                DepartmentName = "",
                                DepartmentCode = await GetCategoryTask(ps.Category._id.ToString()),
                                SupplierCode = await GetSupplierTask(ps.Supplier._id.ToString()),
                                HasPackage = false,
                                BranchCode = ApiSyncSettings.BranchCode,
                                Description = ps.Description
                            };


                            pList.Add(productTemp);
                        }
                        return pList;
                    }
                }
            }
            catch (OperationCanceledException) { }
            catch (Exception /*ex*/) { }

            return null;
        }

        /// <summary>
        /// Sends a caller-built query string unchanged, without escaping, and maps records like the
        /// criteria overload, except that it leaves the received-date cache alone and sets no
        /// Description. The same null-on-failure rules apply.
        /// </summary>
        public async Task<List<Models.Product>> GetProducts(string query_string)
        {
            try
            {
                Ctx.ThrowIfCancellationRequested();

                // get the product
                products = await PullDataAsync<ProductJson>(query_string, Ctx);

                if (products == null || Ctx.IsCancellationRequested)
                    return null;


                if (products.isSuccessful && products.values != null)
                {
                    UpdateCount = products.values.data.Count;
                    var productList = products.values.data;

                    var barcode = "";
                    var clientbarcode1 = "";
                    var clientbarcode2 = "";

                    var pList = new List<Models.Product>();
                    if (productList != null)
                    {
                        foreach (var ps in productList)
                        {
                            // Reset per product for the same reason as in the criteria overload.
                            barcode = "";
                            clientbarcode1 = "";
                            clientbarcode2 = "";
                            if (ps.Barcodes.data.Count > 0)
                                barcode = ps.Barcodes.data[ 0].Code;

                            if (ps.Barcodes.data.Count > 1)
                                clientbarcode1 = ps.Barcodes.data[ 1].Code;

                            if (ps.Barcodes.data.Count > 2)
                                clientbarcode2 = ps.Barcodes.data[ 2].Code;

                            var productTemp = new Models.Product()
                            {
                                ProductId = ps.Id,
                                ChineseName = ps.Chinese_Name,
                                BigQuantity = 0m,
                                CategoryCode = ps.Category._id.ToString(),
                                SystemBarcode = barcode,
                                ClientBarcode = clientbarcode1,
                                CurrentDate = DateTime.Now.ToString("MM/yy"),
                                ProductName = ps.Name,
                                StockNumber = ps.Stock_No,
                                PurchasePrice = Convert.ToDecimal(ps.Prices.data.FirstOrDefault(b => b.Branch._id == ApiSyncSettings.SyncBranch_ID)?.Purchase_Price),
                                SellingPrice = Convert.ToDecimal(ps.Prices.data.FirstOrDefault(b => b.Branch._id == ApiSyncSettings.SyncBranch_ID)?.selling_price),
                                WholesalePrice = Convert.ToDecimal(ps.Prices.data.FirstOrDefault(b => b.Branch._id == ApiSyncSettings.SyncBranch_ID)?.Wholesale_Price),
                                PackagePurchasePrice = 0m,
                                PackageSellingPrice = 0m,
                                PackageWholesalePrice = 0.00m,
                                PackageQuantity = 0m,
                                ReceivedDate = DateTime.TryParse(ps.ReceivedDates.FirstOrDefault(b => b.Branch == ApiSyncSettings.SyncBranch_ID)?.Received_Date, out var receivedDateResult) ? receivedDateResult.ToString("MM/yy") : "00/00",
                                DepartmentName = "",
                                DepartmentCode = await GetCategoryTask(ps.Category._id.ToString()),
                                SupplierCode = await GetSupplierTask(ps.Supplier._id.ToString()),
                                HasPackage = false,
                                BranchCode = ApiSyncSettings.BranchCode
                            };


                            pList.Add(productTemp);
                        }
                        return pList;
                    }

                }
            }
            catch (OperationCanceledException) { }
            catch (Exception /*ex*/) { }

            return null;
        }

        /// <summary>
        /// Posts the ids to the selected-products endpoint and maps the returned list, which
        /// arrives as a bare list with no success flag, so products is not touched. A null id list
        /// throws in ToArray and ends as a null result through the catch.
        /// </summary>
        public async Task<List<Models.Product>> GetSelectedProducts(List<long> productIds)
        {
            try
            {
                Ctx.ThrowIfCancellationRequested();

                // get the product
                List<ProductJson> productList = await PostDataAsync<List<ProductJson>>(APICmdHelper.product_search_selected, productIds.ToArray(), Ctx);

                if (productList == null || Ctx.IsCancellationRequested)
                    return null;


                if (productList != null)
                {
                    UpdateCount = productList.Count;

                    var barcode = "";
                    var clientbarcode1 = "";
                    var clientbarcode2 = "";

                    var pList = new List<Models.Product>();
                    if (productList != null)
                    {
                        foreach (var ps in productList)
                        {
                            barcode = "";
                            clientbarcode1 = "";
                            clientbarcode2 = "";
                            if (ps.Barcodes.data.Count > 0)
                                barcode = ps.Barcodes.data[ 0].Code;

                            if (ps.Barcodes.data.Count > 1)
                                clientbarcode1 = ps.Barcodes.data[ 1].Code;

                            if (ps.Barcodes.data.Count > 2)
                                clientbarcode2 = ps.Barcodes.data[ 2].Code;

                            // Prices and received date are taken for the sync branch as in the
                            // other mappers; Description is not set here.
                            var productTemp = new Models.Product()
                            {
                                ProductId = ps.Id,
                                ChineseName = ps.Chinese_Name,
                                BigQuantity = 0m,
                                CategoryCode = ps.Category._id.ToString(),
                                SystemBarcode = barcode,
                                ClientBarcode = clientbarcode1,
                                CurrentDate = DateTime.Now.ToString("MM/yy"),
                                ProductName = ps.Name,
                                StockNumber = ps.Stock_No,
                                PurchasePrice = Convert.ToDecimal(ps.Prices.data.FirstOrDefault(b => b.Branch._id == ApiSyncSettings.SyncBranch_ID)?.Purchase_Price),
                                SellingPrice = Convert.ToDecimal(ps.Prices.data.FirstOrDefault(b => b.Branch._id == ApiSyncSettings.SyncBranch_ID)?.selling_price),
                                WholesalePrice = Convert.ToDecimal(ps.Prices.data.FirstOrDefault(b => b.Branch._id == ApiSyncSettings.SyncBranch_ID)?.Wholesale_Price),
                                PackagePurchasePrice = 0m,
                                PackageSellingPrice = 0m,
                                PackageWholesalePrice = 0.00m,
                                PackageQuantity = 0m,
                                ReceivedDate = DateTime.TryParse(ps.ReceivedDates.FirstOrDefault(b => b.Branch == ApiSyncSettings.SyncBranch_ID)?.Received_Date, out var receivedDateResult) ? receivedDateResult.ToString("MM/yy") : "00/00",
                                DepartmentName = "",
                                DepartmentCode = await GetCategoryTask(ps.Category._id.ToString()),
                                SupplierCode = await GetSupplierTask(ps.Supplier._id.ToString()),
                                HasPackage = false,
                                BranchCode = ApiSyncSettings.BranchCode,
                            };


                            pList.Add(productTemp);
                        }
                        return pList;
                    }

                }
            }
            catch (OperationCanceledException) { }
            catch (Exception /*ex*/) { }

            return null;
        }

        /// <summary>
        /// Get the Supplier Task
        /// </summary>
        /// <param name="id">The Supplier id</param>
        /// <returns>String</returns>
        public async Task<string> GetSupplierTask(string id)
        {
            // Returns the supplier's code from values[0].code as exactly four characters, or null
            // when cancelled or when the response, its values element or the code cannot be read.
            try
            {
                Ctx.ThrowIfCancellationRequested();

                // get the supplier
                var supplier = JToken.Parse(await POS_WebService.GetAsyncString(string.Format(APICmdHelper.supplier, id), Ctx));

                if (supplier == null || Ctx.IsCancellationRequested)
                    return null;

                if (supplier.HasValues && supplier["values"][ 0] != null)
                {
                    var strResult = supplier["values"][ 0]["code"].ToString();
                    // Both branches end up with the last four characters after left-padding with
                    // zeros: 123456 becomes 3456 and 12 becomes 0012. In the first branch PadLeft
                    // changes nothing, because the text is already longer than four.
                    if (strResult.Length > 4)
                    {
                        strResult = strResult.PadLeft(4, '0')
                            .Substring(strResult.Length > 4 ? strResult.Length - 4 : strResult.Length, 4);
                    }
                    else
                    {
                        strResult = strResult.PadLeft(4, '0');
                        strResult = strResult.Substring(strResult.Length - 4, 4);
                    }
                    return strResult;
                }
            }
            catch (OperationCanceledException) { }
            catch (Exception /*ex*/) { }

            return null;
        }

        /// <summary>
        /// Get the Category Task
        /// </summary>
        /// <param name="id">The Product Category id</param>
        public async Task<string> GetCategoryTask(string id)
        {
            // Same lookup and four-character shaping as GetSupplierTask, against the category
            // endpoint. A null parse or cancellation returns the three-character 000, while an
            // exception or a failed values check returns null, so callers may receive either.
            try
            {
                Ctx.ThrowIfCancellationRequested();

                // get the category
                var category = JToken.Parse(await POS_WebService.GetAsyncString(string.Format(APICmdHelper.category, id), Ctx));

                if (category == null || Ctx.IsCancellationRequested)
                    return "000";

                if (category.HasValues && category["values"][0] != null)
                {
                    var strResult = category["values"][0]["code"].ToString();

                    // For example a code of 7 becomes 0007 and 12345 becomes 2345.
                    if (strResult.Length > 4)
                    {
                        strResult = strResult.PadLeft(4, '0')
                            .Substring(strResult.Length > 4 ? strResult.Length - 4 : strResult.Length, 4);
                    }
                    else
                    {
                        strResult = strResult.PadLeft(4, '0');
                        strResult = strResult.Substring(strResult.Length - 4, 4);
                    }
                    return strResult;
                }
            }
            catch (OperationCanceledException) { }
            catch (Exception /*ex*/) { }

            // Reached when the values check fails or any step throws, including a parse failure or
            // an out-of-range values index.
            return null;
        }
    }
}
