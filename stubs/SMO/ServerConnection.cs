// Stands in for Microsoft.SqlServer.Management.Common.ServerConnection of SQL Server Management
// Objects (SMO). The served SMO package builds for net48 but its SqlClient fails under Mono, so this
// connection opens a System.Data.SqlClient connection instead.
using System.Data.SqlClient;

namespace Microsoft.SqlServer.Management.Common
{
    public class ServerConnection
    {
        // The callers name the instance again in the ConnectionString they set.
        public ServerConnection(string serverInstance)
        {
        }

        public string ConnectionString { get; set; }

        public SqlConnection SqlConnectionObject { get; private set; }

        public void Connect()
        {
            if (SqlConnectionObject != null)
                return;
            var connection = new SqlConnection(ConnectionString);
            connection.Open();
            SqlConnectionObject = connection;
        }

        public void Disconnect()
        {
            if (SqlConnectionObject == null)
                return;
            SqlConnectionObject.Close();
            SqlConnectionObject = null;
        }
    }
}
