/*
 * Runs parameterised queries against the MySQL database named in the user settings and maps branch
 * rows to Branch objects. Every call opens its own connection from a connection string rebuilt
 * from UserSettings.Instance, so replacing or editing the settings takes effect on the next query.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Linq;
using BarcodePrinter.Models;
using MySql.Data.MySqlClient;

namespace BarcodePrinter.Helpers
{
    /// <summary>
    /// The shop's MySQL database, reached with the connection in Settings.xml.
    /// </summary>
    public static class MySQLHelper
    {
        private static string ConnectionString
        {
            get
            {
                return new MySqlConnectionStringBuilder
                {
                    Server = UserSettings.Instance.Server,
                    Database = UserSettings.Instance.Database,
                    UserID = UserSettings.Instance.Username,
                    Password = UserSettings.Instance.Password,
                    CharacterSet = "utf8mb4",
                    SslMode = MySqlSslMode.Disabled
                }.ConnectionString;
            }
        }

        /// <summary>
        /// A failed query is logged and gives an empty table.
        /// </summary>
        public static DataTable GetDataTable(string sql, params MySqlParameter[] parameters)
        {
            // The table is created before the try, so a failed connection, query or fill still
            // returns it, and callers see no rows without being able to tell failure apart.
            var table = new DataTable();
            try
            {
                using (var connection = new MySqlConnection(ConnectionString))
                using (var command = new MySqlCommand(sql, connection))
                using (var adapter = new MySqlDataAdapter(command))
                {
                    command.Parameters.AddRange(parameters);
                    // Fill opens the closed connection itself and closes it again when done.
                    adapter.Fill(table);
                }
            }
            catch (Exception ex)
            {
                LogsHelper.Print("Query failed.", ex.ToString());
            }
            return table;
        }

        public static bool CheckMySqlConnection()
        {
            try
            {
                // Opening and at once disposing the connection checks only that the server,
                // database and credentials are accepted.
                using (var connection = new MySqlConnection(ConnectionString))
                    connection.Open();
                return true;
            }
            catch (Exception ex)
            {
                LogsHelper.Print("Database connection failed.", ex.ToString());
                return false;
            }
        }

        /// <summary>
        /// The branch this database belongs to: the visible branch that is not remote, or 0.
        /// </summary>
        public static int GetDbBranchId()
        {
            // The lowest wid wins when several branches match; an empty or failed query gives 0.
            DataTable table = GetDataTable("SELECT `wid` FROM `branch` WHERE `isremote` = 0 AND `show` = 1 ORDER BY `wid` LIMIT 1");
            return table.Rows.Count > 0 ? Convert.ToInt32(table.Rows[0]["wid"]) : 0;
        }

        /// <summary>
        /// The visible branches, shown as "id-code".
        /// </summary>
        public static BindingList<Branch> GetBranches()
        {
            DataTable table = GetDataTable("SELECT `wid`, `prefixnumber`, `code`, `name` FROM `branch` WHERE `show` = 1 ORDER BY `wid`");
            // One Branch per row, in wid order; wid 3 with code "A" shows as "3-A". A failed query
            // gives an empty list.
            return new BindingList<Branch>(table.Rows.Cast<DataRow>().Select(row => new Branch
            {
                BranchId = Convert.ToInt32(row["wid"]),
                BranchPrefix = Convert.ToInt32(row["prefixnumber"]),
                BranchCode = row["code"].ToString(),
                BranchName = row["name"].ToString(),
                DisplayName = row["wid"] + "-" + row["code"]
            }).ToList());
        }
    }
}
