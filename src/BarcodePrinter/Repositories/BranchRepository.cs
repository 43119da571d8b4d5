/*
 * Fetches branch records from the web API and maps each JSON branch into a Branch model whose
 * DisplayName feeds a combo box. Every request watches one cancellation token, copied from
 * ApiSyncSettings.apiTokenSrc when the instance is built, so cancelling that shared source stops
 * this repository's pending calls too. The single-record lookups read only the first element of
 * the response's "values" array. GetBranches makes two list requests: the first only learns the
 * total count, and the second asks for that many rows in one page. An exception, a null response
 * or a cancellation ends in a null result rather than an error for the caller.
 */
using BarcodePrinter.Helpers;
using BarcodePrinter.JsonEntities;
using BarcodePrinter.Models;
using BarcodePrinter.WebService;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;

namespace BarcodePrinter.Repositories
{
    public class BranchRepository : SyncRepository
    {
        /// <summary>
        /// Holds the last deserialized list response. GetBranches overwrites it twice per call, so
        /// after a call it holds the full single-page fetch.
        /// </summary>
        public RootObject<BranchJson> branches { get; private set; }

        /// <summary>
        /// CancellationToken is a struct copied in the constructor, so if
        /// ApiSyncSettings.apiTokenSrc is later replaced this instance keeps watching the old
        /// source's token.
        /// </summary>
        CancellationToken Ctx;

        CancellationTokenSource tknSource;

        public string LastSuccessSyncDateTime { get; set; }

        public int UpdateCount { get; set; }

        public BranchRepository()
        {
            this.Ctx = ApiSyncSettings.apiTokenSrc.Token;
        }

        public async Task<Branch> GetProductById(string id)
        {
            try
            {
                // Cancellation before the request throws OperationCanceledException, which the
                // catch below turns into a null result.
                Ctx.ThrowIfCancellationRequested();
                string response = await POS_WebService.GetAsyncString(string.Format(APICmdHelper.product, id), Ctx);
                if (Ctx.IsCancellationRequested)
                    return null;

                if (response != null)
                {
                    var jsonResult = JObject.Parse(response);

                    var branchDetail = JsonConvert.DeserializeObject<BranchJson>(jsonResult["values"][0].ToString());

                    var finalResult = new Branch
                    {
                        BranchId = (int)branchDetail.id,
                        BranchName = branchDetail.name,
                        BranchCode = branchDetail.code,
                        //For bind display member in combo box
                        DisplayName = branchDetail.name + " - " + branchDetail.id
                    };

                    return finalResult;
                }
                else
                    if (Ctx.IsCancellationRequested)
                    return null;
            }
            catch (Exception ex)
            {
                //no action taken
            }

            return null;
        }

        public async Task<Branch> GetBranchById(string id)
        {
            try
            {
                Ctx.ThrowIfCancellationRequested();
                string response = await POS_WebService.GetAsyncString(string.Format(APICmdHelper.branch, id), Ctx);
                // The response can arrive after cancellation; this second check drops it instead
                // of building a Branch from it.
                if (Ctx.IsCancellationRequested)
                    return null;

                if (response != null)
                {
                    var jsonResult = JObject.Parse(response);

                    // Only the first entry of "values" is read. An empty or missing array throws
                    // inside the try, and the method then returns null.
                    var branchDetail = JsonConvert.DeserializeObject<BranchJson>(jsonResult["values"][0].ToString());

                    // DisplayName joins name and id, so a branch named "Main" with id 7 shows as
                    // "Main - 7".
                    var finalResult = new Branch
                    {
                        BranchId = (int)branchDetail.id,
                        BranchName = branchDetail.name,
                        BranchCode = branchDetail.code,
                        //For bind display member in combo box
                        DisplayName = branchDetail.name + " - " + branchDetail.id
                    };

                    return finalResult;
                }
                else
                    if (Ctx.IsCancellationRequested)
                    return null;
            }
            catch (Exception ex)
            {
                //no action taken
            }

            // Reached on a null response, on cancellation, or after any swallowed exception.
            return null;
        }

        public async Task<List<Branch>> GetBranches()
        {
            try
            {
                Ctx.ThrowIfCancellationRequested();
                // This first pull uses the endpoint's default page size and serves only to read
                // the pagination total.
                this.branches = await PullDataAsync<BranchJson>(APICmdHelper.branch_list, Ctx);

                // Each null-conditional step yields null if that level is missing, and the whole
                // chain then falls back to 0.
                int itemTotal = branches?.values?.meta?.pagination?.total ?? 0;

                // Requests a page as large as the total so every branch arrives at once. For
                // example, a total of 42 asks for 42 per page, while a total of 0 or an unreadable
                // one asks for 1000.
                string url = APICmdHelper.branch_list + string.Format(APICmdHelper.per_page_without_pagination, itemTotal > 0 ? itemTotal : 1000);

                this.branches = await PullDataAsync<BranchJson>(url, Ctx);

                // A null second pull or a cancellation during it returns null, and the earlier
                // first-pull result is discarded.
                if (branches == null || Ctx.IsCancellationRequested)
                    return null;

                // An unsuccessful or empty response skips the mapping and falls through to return
                // null.
                if (branches.isSuccessful && branches.values != null)
                {
                    var branchList = new List<Branch>();
                    foreach (var item in branches.values.data)
                    {
                        Branch branch = new Branch();
                        // A null code leaves BranchCode at the Branch default instead of assigning
                        // null.
                        if (item.code != null)
                            branch.BranchCode = item.code;
                        branch.BranchId = (int)item.id;
                        branch.BranchName = item.name;
                        //For bind display member in combo box
                        branch.DisplayName = item.name + " - " + item.id;
                        branchList.Add(branch);

                    }
                    return branchList;
                }
            }
            catch (Exception ex)
            {
                //No action taken
            }
            return null;
        }
    }
}
