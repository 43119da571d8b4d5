/*
 * Static product caches shared across the application. Products holds products keyed by id for
 * label use. productSearchList holds only the latest search or refresh results, so a selected grid
 * row can be resolved. SearchProducts fetches from ProductsRepository, replaces the search
 * dictionary and returns a DataTable. Its barcode and cost columns follow UserSettings.
 * GetSelectedProductInfo later looks a row's Wid up in that dictionary. GetUpdatedData re-fetches
 * one product synchronously and stores it in both caches.
 */
using BarcodePrinter.Helpers;
using BarcodePrinter.Models;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading.Tasks;

namespace BarcodePrinter.Repositories
{
    public static class ProductsController
    {
        /// <summary>
        /// Rebuilt from scratch by every setProductDictionary call, so it reflects only the most
        /// recent search or refresh.
        /// </summary>
        private static Dictionary<long, Product> productSearchList;

        public static Dictionary<long, Product> Products;

        private static ProductsRepository repo = new ProductsRepository();

        public static List<Product> GetUpdatedData(Product product)
        {
            List<Product> newProducts = new List<Product>();

            // With no cache yet, or an empty one, the method returns an empty list rather than
            // null.
            if (Products == null)
                return newProducts;

            var currentProducts = Products.ToList().Select(i => i.Value).ToList();

            if (currentProducts.Count > 0)
            {
                // Runs the async fetch on the thread pool and blocks on Wait, so this method stays
                // synchronous for its callers.
                Task.Run(async () =>
                {
                    Product newProduct = await repo.GetProductById(product.ProductId.ToString());

                    if (newProduct != null)
                        newProducts.Add(newProduct);
                }).Wait();

                // Replaces the search dictionary with the refreshed result, leaving it with at
                // most one entry.
                setProductDictionary(newProducts);

                foreach (var p in newProducts)
                    ProductsController.Add(p);
            }

            return newProducts;
        }

        public static async Task<DataTable> SearchProducts(string value, Enums.InitialSearchBy searchBy)
        {
            repo = new ProductsRepository();
            var prodList = await repo.GetProducts(value, searchBy);

            if (prodList == null)
                return null;

            // A duplicate ProductId in prodList makes Dictionary.Add throw ArgumentException.
            setProductDictionary(prodList);

            // The Barcode column follows BarcodeDataType. The Cost column shows the wholesale
            // price when the printed price type is wholesale, and the purchase price otherwise.
            DataTable dtable = DataConverter.ToDataTable(prodList.Select(pl => new ProductSearch
            {
                Wid = pl.ProductId,
                StockNo = pl.StockNumber,
                Barcode = (UserSettings.Instance.BarcodeDataType == Enums.BarcodeDataType.ClientBarcode) ? pl.ClientBarcode : pl.SystemBarcode,
                Product = pl.ProductName,
                ChineseName = pl.ChineseName,
                Description = pl.Description,
                Cost = ((UserSettings.Instance.PrintedPriceType) == Enums.PriceType.WholeSalePrice) ? pl.WholesalePrice : pl.PurchasePrice,
                SellingPrice = pl.SellingPrice
            }).ToList());

            return dtable;
        }

        public static void setProductDictionary(List<Product> pList)
        {
            productSearchList = new Dictionary<long, Product>();
            foreach (var p in pList)
            {
                productSearchList.Add(p.ProductId, p);
            }
        }

        public static Product GetSelectedProductInfo(long Wid)
        {
            try
            {
                // With id 0 and no Products cache, the lookup returns a blank Product stored under
                // key 0. Any other missing id throws KeyNotFoundException, which is rethrown
                // unchanged.
                if (Wid == 0 && Products == null)
                {
                    productSearchList = new Dictionary<long, Product>() { { 0, new Product() } };
                }

                return productSearchList[Wid];
            }
            catch (Exception ex)
            {
                throw;
            }
        }

        public static void Add(Product productInfo)
        {
            if (Products == null)
                Products = new Dictionary<long, Product>();

            // An existing id or a product from another branch is stored through the indexer, which
            // inserts or replaces. Add is reached only when the key is absent, so every call
            // leaves the product stored under its id.
            if (Products.ContainsKey(productInfo.ProductId) || productInfo.BranchCode != ApiSyncSettings.BranchCode)
                Products[productInfo.ProductId] = productInfo;
            else
                Products.Add(productInfo.ProductId, productInfo);
        }
    }
}
