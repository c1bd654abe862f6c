// Stands in for Microsoft.SqlServer.Management.Smo.Server, Database and DatabaseCollection of SQL
// Server Management Objects (SMO): the server lists its databases through its ServerConnection.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data.SqlClient;
using Microsoft.SqlServer.Management.Common;

namespace Microsoft.SqlServer.Management.Smo
{
    public class Server
    {
        public Server()
            : this(new ServerConnection())
        {
        }

        public Server(ServerConnection serverConnection)
        {
            ConnectionContext = serverConnection;
        }

        public ServerConnection ConnectionContext { get; private set; }

        public DatabaseCollection Databases
        {
            get
            {
                ConnectionContext.Connect();
                var list = new List<Database>();
                using (var cmd = new SqlCommand("SELECT name FROM sys.databases ORDER BY name", ConnectionContext.SqlConnectionObject))
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                        list.Add(new Database(this, reader.GetString(0)));
                }
                return new DatabaseCollection(list);
            }
        }
    }

    public class Database
    {
        public Database()
        {
        }

        public Database(Server server, string name)
        {
            Parent = server;
            Name = name;
        }

        public Server Parent { get; set; }

        public string Name { get; set; }
    }

    public class DatabaseCollection : ReadOnlyCollection<Database>
    {
        public DatabaseCollection(IList<Database> list)
            : base(list)
        {
        }
    }
}
