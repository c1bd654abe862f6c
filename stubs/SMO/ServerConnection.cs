// Stands in for Microsoft.SqlServer.Management.Common.ServerConnection of SQL Server Management
// Objects (SMO). The served SMO package builds for net48 but its SqlClient fails under Mono, so this
// connection opens a System.Data.SqlClient connection instead.
using System.Data;
using System.Data.SqlClient;

namespace Microsoft.SqlServer.Management.Common
{
    public class ServerConnection
    {
        private string connectionString;

        public ServerConnection()
            : this("(local)")
        {
        }

        public ServerConnection(string serverInstance)
        {
            ServerInstance = serverInstance;
        }

        public string ServerInstance { get; set; }

        public string ConnectionString
        {
            get { return connectionString ?? "Data Source=" + ServerInstance + ";Integrated Security=True"; }
            set { connectionString = value; }
        }

        public SqlConnection SqlConnectionObject { get; private set; }

        public bool IsOpen
        {
            get { return SqlConnectionObject != null && SqlConnectionObject.State == ConnectionState.Open; }
        }

        public void Connect()
        {
            if (IsOpen)
                return;
            SqlConnectionObject = new SqlConnection(ConnectionString);
            SqlConnectionObject.Open();
        }

        public void Disconnect()
        {
            if (SqlConnectionObject != null)
                SqlConnectionObject.Dispose();
            SqlConnectionObject = null;
        }
    }
}
