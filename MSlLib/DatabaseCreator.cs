// Stands in for the maker's MSlLib library (not in the tree): DatabaseCreator creates a SQL Server
// database and runs a T-SQL script file on it through System.Data.SqlClient.
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace MSlLib.MSlLib
{
    public class DatabaseCreator
    {
        /// <summary>
        /// Creates database dbName on the server; an empty user signs in with Windows authentication.
        /// False when the server refuses or cannot be reached.
        /// </summary>
        public bool CreateSQLDb(string serverName, string dbName, string userId, string password)
        {
            SqlConnectionStringBuilder csb = new SqlConnectionStringBuilder();
            csb.DataSource = serverName;
            csb.InitialCatalog = "master";
            if (string.IsNullOrEmpty(userId))
                csb.IntegratedSecurity = true;
            else
            {
                csb.UserID = userId;
                csb.Password = password;
            }
            try
            {
                using (SqlConnection conn = new SqlConnection(csb.ConnectionString))
                using (SqlCommand cmd = conn.CreateCommand())
                {
                    conn.Open();
                    cmd.CommandText = "CREATE DATABASE [" + dbName.Replace("]", "]]") + "]";
                    cmd.ExecuteNonQuery();
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Runs the script at path batch by batch (batches end at a line holding only GO).
        /// Stops at the first failing batch and returns false.
        /// </summary>
        public bool ExecuteSQLScript(string path, string connectionString)
        {
            try
            {
                using (SqlConnection conn = new SqlConnection(connectionString))
                {
                    conn.Open();
                    foreach (string batch in SplitBatches(File.ReadAllText(path)))
                    {
                        using (SqlCommand cmd = conn.CreateCommand())
                        {
                            cmd.CommandText = batch;
                            cmd.CommandTimeout = 0;
                            cmd.ExecuteNonQuery();
                        }
                    }
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        private static List<string> SplitBatches(string script)
        {
            List<string> batches = new List<string>();
            StringBuilder batch = new StringBuilder();
            foreach (string line in script.Replace("\r\n", "\n").Split('\n'))
            {
                if (Regex.IsMatch(line, @"^\s*GO\s*$", RegexOptions.IgnoreCase))
                {
                    if (batch.ToString().Trim() != "")
                        batches.Add(batch.ToString());
                    batch.Length = 0;
                }
                else
                    batch.Append(line).Append('\n');
            }
            if (batch.ToString().Trim() != "")
                batches.Add(batch.ToString());
            return batches;
        }
    }
}
