// Stands in for ADOX.Catalog of the msadox COM library ("Microsoft ADO Ext. for DDL and Security"):
// Create makes the new, empty database that the Jet connection string names, for the Jet stand-in
// (stubs/Jet, a SQLite file).
using System.IO;
using Jet;

namespace ADOX
{
    public class Catalog
    {
        /// <summary>Creates the empty database file the connection string's Data Source names; an existing one is an error, as in Jet.</summary>
        public object Create(string ConnectString)
        {
            OleDbConnection conn = new OleDbConnection(ConnectString);
            if (File.Exists(conn.DataSource))
                throw new IOException("Database already exists: " + conn.DataSource);
            File.WriteAllBytes(conn.DataSource, new byte[0]);
            conn.Open();
            return conn;
        }
    }
}
