// Stands in for Microsoft.SqlServer.Management.Smo.Server and Database of SQL Server Management
// Objects (SMO): the server lists its databases through its ServerConnection.
using System.Collections.Generic;
using System.Data.SqlClient;
using Microsoft.SqlServer.Management.Common;

namespace Microsoft.SqlServer.Management.Smo
{
    public class Server
    {
        /// <summary>
        /// Leaves ConnectionContext null, so Databases then throws, unlike SMO, where this
        /// constructor targets the local default instance.
        /// </summary>
        public Server()
        {
        }

        public Server(ServerConnection serverConnection)
        {
            ConnectionContext = serverConnection;
        }

        public ServerConnection ConnectionContext { get; private set; }

        public List<Database> Databases
        {
            get
            {
                ConnectionContext.Connect();
                var list = new List<Database>();
                using (var cmd = new SqlCommand("SELECT name FROM sys.databases ORDER BY name", ConnectionContext.SqlConnectionObject))
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                        list.Add(new Database { Name = reader.GetString(0) });
                }
                return list;
            }
        }
    }

    public class Database
    {
        public string Name { get; set; }
    }
}
