/*
 * Loads one import transaction as raw JSON from the web API and turns its detail lines into
 * products with summed quantities. The transaction kind is fixed in the constructor. It chooses
 * both the endpoint used by GetTransaction and the label placed in its message boxes.
 * GetTransaction accepts a sheet only if it was created by the current sync branch and its
 * approval status value is 3. Otherwise it shows a MessageBox and returns null.
 * GetPurchaseInboundProducts reads values.details.data from such a JObject and groups the lines by
 * product id. It then fetches the matching product records through ProductsRepository and joins
 * them back to the quantity totals. Both methods swallow exceptions and return null on any
 * failure.
 */
using BarcodePrinter.Helpers;
using BarcodePrinter.Models;
using BarcodePrinter.WebService;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace BarcodePrinter.Repositories
{
    public class ImportRepository : SyncRepository
    {
        /// <summary>
        /// Comes from this instance's own CancellationTokenSource, so cancellation here is local to
        /// one ImportRepository.
        /// </summary>
        CancellationToken Ctx;

        /// <summary>
        /// Supplies the full product records for the ids found in a transaction.
        /// </summary>
        private ProductsRepository repo;

        public enum ImportTransactionType { PurchaseOrder, PurchaseInbound, StockDeliveryInbound, StockDeliveryOutbound }

        /// <summary>
        /// Set once in the constructor; GetTransaction switches on it to pick the URL and the
        /// message label.
        /// </summary>
        ImportTransactionType TransactionType;

        CancellationTokenSource tknSource;

        public ImportRepository(ImportTransactionType type)
        {
            tknSource = new CancellationTokenSource();
            Ctx = tknSource.Token;
            TransactionType = type;
            repo = new ProductsRepository();
        }

        public async Task<Dictionary<Product, decimal>> GetPurchaseInboundProducts(JObject data)
        {
            try
            {
                if (data == null || Ctx.IsCancellationRequested)
                    return null;

                // Indexing a missing key yields null, and the next index then throws; the general
                // catch turns that into a null result.
                var productList = data["values"]["details"]["data"];

                var pList = JsonConvert.DeserializeObject<List<ProductInboundDetail>>(productList.ToString());

                // Lines for the same product are merged: the Qty strings are parsed, summed and
                // turned back into a string. For example, lines "2" and "3" for product 15 become
                // one entry with Qty "5". Non-numeric Qty text makes decimal.Parse throw, which
                // ends in null.
                var result = pList
                     .GroupBy(l => l.Product._id)
                     .Select(cl => new
                     {
                         ProductId = cl.First().Product._id,
                         Qty = cl.Sum(c => decimal.Parse(c.Qty)).ToString(),
                     }).ToList();

                // The ids are passed to the repository in ascending order. A line with a null id
                // makes .Value throw, which also ends in null.
                var orderedList = result.OrderBy(x => x.ProductId).Select(x => x.ProductId.Value).ToList();

                var getproducts = await repo.GetSelectedProducts(orderedList);

                // This is an inner join on product id, so ids the repository did not return are
                // dropped. The summed Qty text is then parsed back into a decimal value for each
                // product.
                var inboundItems = getproducts
                    .Join(result,
                          r => (long?)r.ProductId,
                          s => s.ProductId,
                          (r, s) => new
                          {
                              Product = r,
                              Qty = s.Qty
                          }).ToDictionary(x => x.Product, x => decimal.Parse(x.Qty));

                return inboundItems;
            }
            catch (OperationCanceledException oEx) { }
            catch (Exception ex) { }

            return null;
        }

        public async Task<JObject> GetTransaction(string TransactionId)
        {
            try
            {
                string url = "";
                string label = "";

                Ctx.ThrowIfCancellationRequested();

                switch (TransactionType)
                {
                    case ImportTransactionType.PurchaseOrder:
                        url = string.Format(APICmdHelper.purchase_order, TransactionId);
                        label = "Purchase Order";
                        break;
                    case ImportTransactionType.PurchaseInbound:
                        url = string.Format(APICmdHelper.purchase_inbound, TransactionId);
                        label = "Purchase Inbound";
                        break;
                    case ImportTransactionType.StockDeliveryInbound:
                        url = string.Format(APICmdHelper.stock_delivery_inbounds, TransactionId);
                        label = "Stock Delivery Inbound";
                        break;
                    case ImportTransactionType.StockDeliveryOutbound:
                        url = string.Format(APICmdHelper.stock_delivery_outbounds, TransactionId);
                        label = "Stock Delivery Outbound";
                        break;
                }
                var strResult = await PullSingleDataAsync(url, Ctx);
                // Parsing happens before the null and cancellation check, so json is null exactly
                // when no text came back.
                JObject json = strResult == null ? null : JObject.Parse(strResult);

                // A missing response and a cancellation both show the same not-found message.
                if (strResult == null || Ctx.IsCancellationRequested)
                {
                    MessageBox.Show("Unable to find " + label + " sheet number for this branch.");
                    return null;
                }

                // Json.NET renders a boolean true token as "True", so the flag is compared in its
                // string form. A missing "isSuccessful" key throws here and ends in null.
                if (json != null && json["isSuccessful"].ToString() == "True")
                {
                    long branchId = 0;
                    // TryParse leaves 0 when the text is not a number. A missing key throws
                    // instead and is caught below.
                    long.TryParse(json["values"]["created_from"]["id"].ToString(), out branchId);

                    long approvalVal = 0;
                    long.TryParse(json["values"]["approval_status"]["value"].ToString(), out approvalVal);

                    // The sheet must come from the branch chosen for syncing. An unparsed id of 0
                    // fails this check unless the sync branch id is also 0.
                    if (branchId != ApiSyncSettings.SyncBranch_ID)
                    {
                        MessageBox.Show("Unable to find " + label + " sheet number for this branch.");
                        return null;
                    }

                    // Only approval value 3 passes; every other value, including an unparsed 0, is
                    // rejected as unapproved.
                    if (approvalVal != 3)
                    {
                        MessageBox.Show("Unable to use Unapproved " + label + " transaction.");
                        return null;
                    }

                    return json;
                }
                else if (json["errors"]?["show.failed"]?.ToString().Length > 0)
                {
                    MessageBox.Show(json["errors"]["show.failed"].ToString());
                    return null;
                }
                else
                {
                    // After this message, control falls through to the final return null.
                    MessageBox.Show("Unable to find " + label + " sheet number for this branch.");
                }
            }
            catch (OperationCanceledException) { }
            catch (Exception ex) { }

            return null;
        }
    }
}
