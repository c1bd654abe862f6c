// Stands in for ADOX.Catalog of the msadox COM library ("Microsoft ADO Ext. for DDL and Security"),
// which has no managed package and no engine here: Create reports that the Jet engine is missing.
using System;

namespace ADOX
{
    public class Catalog
    {
        /// <summary>Would create the Jet database the connection string names; Jet is not available here.</summary>
        public object Create(string ConnectString)
        {
            throw new NotSupportedException("The Microsoft Jet database engine is not available: cannot create the database (" + ConnectString + ").");
        }
    }
}
