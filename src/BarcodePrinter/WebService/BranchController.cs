/*
 * Looks branches up in the dictionary that BranchesController.GetBranches fills; GetData ignores
 * its argument and returns the configured sync branch, and a missing key throws
 * KeyNotFoundException.
 */
using BarcodePrinter.Helpers;
using BarcodePrinter.Models;
using BarcodePrinter.Repositories;
using Newtonsoft.Json;

namespace BarcodePrinter.WebService
{
    public static class BranchController
    {
        public static Branch GetData(object id)
        {
            return BranchesController.branchList[ApiSyncSettings.SyncBranch_ID];
        }

        public static Branch GetBranch(long Id)
        {
            return BranchesController.branchList[Id];
        }
    }
}
