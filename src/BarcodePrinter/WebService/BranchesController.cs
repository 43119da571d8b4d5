/*
 * Fetches branches through BranchRepository and copies each into a new Branch whose BranchPrefix
 * is taken from BranchId. It then rebuilds the shared branchList dictionary, keyed by BranchId,
 * that BranchController reads.
 */
using BarcodePrinter.Models;
using BarcodePrinter.Repositories;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace BarcodePrinter.WebService
{
    public static class BranchesController
    {
        private static BranchRepository repo;
        public static Dictionary<long, Branch> branchList;

        public static async Task<List<Branch>> GetBranches()
        {
            repo = new BranchRepository();
            List<Branch> list = await repo.GetBranches();
            // A null fetch returns null and leaves any earlier branchList unchanged.
            if (list == null)
            {
                return null;
            }
            // DisplayName joins name and id, for example "Main" with id 3 gives "Main - 3".
            List<Branch> listTemp = list.Select(b => new Branch()
            {
                BranchCode = b.BranchCode,
                BranchId = b.BranchId,
                BranchName = b.BranchName,
                BranchPrefix = b.BranchId,
                DisplayName = b.BranchName + " - " + b.BranchId
            }).ToList();

            // A new dictionary replaces the old one on each call, and Add throws ArgumentException
            // on a duplicate BranchId.
            branchList = new Dictionary<long, Branch>();
            foreach (Branch branch in listTemp) {
                branchList.Add(branch.BranchId, branch);
            }
            return listTemp;
        }
    }
}
