/*
 * Loads one branch's id, prefix, code and name, either from the web API or from the MySQL branch
 * table, as chosen by UserSettings.UseWebApi. The parameterless constructor leaves every property
 * at its default. The id constructor also leaves them at their defaults when its source yields
 * nothing.
 */
using System.Data;
using BarcodePrinter.Helpers;
using BarcodePrinter.WebService;
using System;

namespace BarcodePrinter.Models
{
    public class Branch
    {
        public String BranchName { get; set; }
        public String BranchCode { get; set; }
        public int BranchId       { get; set; }
        public int BranchPrefix   { get; set; }
        public string DisplayName { get; set; }

        public Branch()
        {

        }

        public Branch(int branchId)
        {
            // In API mode the database is never queried; if the network is unavailable, the object
            // keeps its default values.
            if (UserSettings.UseWebApi)
            {
                Branch branchModel = new Branch();

                if (ApiSyncSettings.NetIsAvailable)
                {
                    branchModel = BranchController.GetData(branchId);

                    BranchId = branchModel.BranchId;
                    BranchPrefix = branchModel.BranchPrefix;
                    BranchCode = branchModel.BranchCode;
                    BranchName = branchModel.BranchName;
                    // The API path builds DisplayName as name, then " - ", then id; for example,
                    // Main with id 3 gives "Main - 3".
                    DisplayName = branchModel.BranchName + " - " + branchModel.BranchId;
                }

                return;
            }

            // Only a branch row with show = 1 and isremote = 0 is read, and LIMIT 1 takes the
            // first match. Here DisplayName comes from the query as wid-code; for example, 3 and
            // MN give "3-MN", a different form from the API path.
            DataTable table = MySQLHelper.GetDataTable(

                @"SELECT 
                                            `wid`, 
                                            `prefixnumber`, 
                                            `code`, 
                                            `name`, 
                                            CONCAT(`wid`, '-', `code`) as `displayname` 
                                          FROM `branch`
                                          WHERE `wid` = " + branchId + @" AND `show` = 1 AND `isremote` = 0
                                          LIMIT 1");

            // With no matching row every property stays at its default, so BranchId is 0 rather
            // than the requested id.
            if (table.Rows.Count > 0)
            {
                DataRow row = table.Rows[0];
                BranchId = branchId;
                BranchPrefix = Convert.ToInt32(row["prefixnumber"]);
                BranchCode = row["code"].ToString();
                BranchName = row["name"].ToString();
                DisplayName = row["displayname"].ToString();
            }
        }
    }
}
