using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Data.OleDb;
using System.Windows.Forms;
using System.Data;
using Model;
using System.Data.SqlClient;
using Dal;
using MSlLib;
using System.Reflection;

using System.Data.SQLite;

using System.Data.Common;
using System.Data.Odbc;
namespace Dal
{
    using T11 = CommonClass.T11;

    /// <summary>
    /// All members are static, and the static fields below are the shared state, so every caller,
    /// including the thread started by checkServerDBExistThread, sees and changes the same cache
    /// and the same SQLite path.
    /// </summary>
    public sealed class SqliteHelper2
    {

        /// <summary>
        /// Separator arrays for String.Split; within this class only delimsemi is used, by
        /// Exec_S_Access to cut a script into statements on ';'.
        /// </summary>
        public static char[] delimcomma = new char[] { ',' };
        public static char[] delimsemi = new char[] { ';' };
        public static char[] delim14 = new char[] { '|' };
        public static char[] delimrbr = new char[] { '[' };
        public static char[] delimlBr = new char[] { ']' };
        public static char[] delimlneline = new char[] { '\n' };
        /// <summary>
        /// Process-wide cache of DBList rows filled by fillServerDBlistData. Once it holds any
        /// entry it is returned as is, so rows added to DBList afterwards are not seen; within this
        /// class it is only ever appended to.
        /// </summary>
        public static List<DBData> CachedDBList = new List<DBData>();
        /// <summary>
        /// Folder of the Access server catalogue, fixed from the working directory when the type
        /// initializes. It ends in a backslash so serverDBname can be appended directly, as
        /// getServerDBConnection and checkServerDBExist do.
        /// </summary>
        public static string ServerDBPath = Directory.GetCurrentDirectory() + "\\PushDB\\";
        public static string serverDBname = "Server.mdb";
        /// <summary>
        /// Default SQLite connection string pointing at pushdb.db in the current directory.
        /// ConnString overwrites it in full mode with the per-database file, so MigrateDBFromIntime
        /// and ExecuteManySql, which read this field directly, follow whatever name ConnString saw
        /// last.
        /// </summary>
        public static string connString = "Data Source=" + System.Environment.CurrentDirectory + "\\pushdb.db";

        /// <summary>
        /// Returns the non-group DBList rows as DBData objects, reading the catalogue only while
        /// the cache is empty. A failed catalogue query yields an empty list and leaves the cache
        /// empty, so the next call tries again.
        /// </summary>
        public static List<DBData> fillServerDBlistData()
        {
            // A cache hit returns the shared cache list itself, whereas a fresh load returns a
            // separate list holding the same objects.
            if (CachedDBList.Count>0)
            {
                return CachedDBList;
            }
            List<DBData> srvList = new List<DBData>();
            // ISGroup=0 leaves out group rows such as the DBID -2 row written by
            // FixstanaloneDBINServerDB. OpenRecordSetOLE closes the connection after a successful
            // read and returns null on any error.
            DataTable dt = OpenRecordSetOLE(getServerDBConnection(), "Select * from DBList where ISGroup=0");

            if (dt==null)
            {
                return (srvList);
            }
            if (dt.Rows.Count > 0)
            {
                foreach (DataRow oRecord in dt.Rows)
                {
                    DBData dbx = new DBData();
                    dbx.DBID =  T11.AsIntegerF(oRecord["DBID"]);
                    dbx.Company =  T11.AsstringF(oRecord["Company"]);
                    dbx.Remark =  T11.AsstringF(oRecord["Remark"]);
                    dbx.DBName = T11.AsstringF(oRecord["DBName"]);
                    dbx.SQL_ServerName = T11.AsstringF(oRecord["SQL_ServerName"]);
                    dbx.SQL_DBNAme = T11.AsstringF(oRecord["SQL_DBNAme"]);
                    dbx.ISAccess = T11.AsBooleanF(oRecord["ISAccess"]);
                    dbx.Access_DBPath = T11.AsstringF(oRecord["Access_DBPath"]);
                    dbx.ISWindowsAuthentication = T11.AsBooleanF(oRecord["ISWindowsAuthentication"]);
                    dbx.ISSQLServerAuthentication = T11.AsBooleanF(oRecord["ISSQLServerAuthentication"]);
                    dbx.SQL_UserID = T11.AsstringF(oRecord["SQL_UserID"]);
                    dbx.SQL_Password = T11.AsstringF(oRecord["SQL_Password"]);
                    dbx.connectionstring = T11.AsstringF(oRecord["connectionstring"]);
                    dbx.group_Id = T11.AsIntegerF(oRecord["group_Id"]);
                    dbx.ISActive = T11.AsBooleanF(oRecord["ISActive"]);
                    dbx.ISActive = T11.AsBooleanF(oRecord["IsStandAloneMode"]);
                    // These four columns sit in one try block because older catalogues lack them
                    // until createserverDBTables adds them. A missing column makes the DataRow
                    // indexer throw, and that column and every one after it keep their defaults.
                    try
                    {
                        dbx.PortNo = T11.AsIntegerF(oRecord["PortNo"]);
                        dbx.ConnectionTypei = T11.AsIntegerF(oRecord["ConnectionTypei"]);
                        dbx.ConnectionType = T11.AsstringF(oRecord["ConnectionType"]);
                        dbx.DriverName = T11.AsstringF(oRecord["DriverName"]);
                    }
                    catch { }
                   
                    // The catalogue itself, named by an empty string or "Server", is treated as
                    // Access whatever its stored flag says.
                    if (dbx.DBName == "" || dbx.DBName == "Server")
                    {
                        dbx.ISAccess = true;
                    }
                    // A stored "0" in the credential columns counts as no value, so the non-empty
                    // checks in GetConnectionString see an empty string.
                    if (dbx.SQL_UserID == "0")
                        dbx.SQL_UserID = "";
                    if (dbx.SQL_Password == "0")
                        dbx.SQL_Password = "";
                    // Provider choice for non-Access rows: ConnectionTypei 0 or 1 gives SQL
                    // Server, 4 gives MySQL, and any other number leaves dbtype as DBData
                    // initialised it. createserverDBTables backfills 1 for existing non-Access
                    // rows, which therefore land on SQL Server here.
                    if (!dbx.ISAccess)
                    {
                        if (dbx.ConnectionTypei == 0 || dbx.ConnectionTypei == 1)
                        {
                            dbx.dbtype = DBConnType.SQLServer;
                        }
                        else if(dbx.ConnectionTypei == 4)
                            {
                            dbx.dbtype = DBConnType.MySQL;
                        }
                        

                    }
                    else
                        dbx.dbtype = DBConnType.Access;
                    // Each row goes both to the returned list and to the cache, so the two hold
                    // the same objects after a fresh load.
                    srvList.Add(dbx);

                    CachedDBList.Add(dbx);
                    // Pumps pending Windows Forms messages between rows so a long load keeps the
                    // window responsive.
                    System.Windows.Forms.Application.DoEvents();
                }
            }

            return (srvList);
        }

        /// <summary>
        /// Returns the provider of a named database without building a connection string. Blank
        /// names and the exact text "Server" short-circuit to Access; any other name, including
        /// "server" in lower case, goes through the cache lookup.
        /// </summary>
        public static DBConnType CheckIDBType(string DBName)
        {
            if (DBName.Trim() != "" && DBName != "Server")
            {
                // The match is trimmed and case-insensitive, so " payroll " finds an entry named
                // "PAYROLL".
                return fillServerDBlistData().Find(item => item.DBName.Trim().ToUpper() == DBName.Trim().ToUpper()).dbtype;
            }
            else
            {
                return DBConnType.Access; // default to Access
            }
        }
        /// <summary>
        /// Builds the provider connection string for a database name from its cached DBList row.
        /// GetDBRec stores the result on the record, and Excute_SQL, DLookup, GetData and the
        /// OpenRecordSet family connect with it.
        /// </summary>
        public static string GetConnectionString(string DBName)
        {
           
            // Stays empty and is returned at the end when the row's dbtype is none of the three
            // handled providers.
            String conn = "";

            if (DBName.Trim() != "" && DBName != "Server")
            {

                DBData dbx = fillServerDBlistData().Find(item => item.DBName.Trim().ToUpper() == DBName.Trim().ToUpper());
                // The DBID -3 row, written by FixstanaloneDBINServerDB, carries an encrypted copy
                // of the INI connection string and is flagged ISAccess, so it is decrypted and
                // used as is instead of being rebuilt from fields.
                if (dbx.ISAccess && dbx.DBID == -3)
                {
                    return CommonClass.T11.DecryptStr(dbx.connectionstring);
                }
                if (dbx.dbtype == DBConnType.Access ) 
                {
                    // Every Access file shares the one CommonClass.AccessPassword; only the path
                    // comes from the row.
                    return "Provider=Microsoft.Jet.OLEDB.4.0;data source=" + dbx.Access_DBPath + ";Jet OLEDB:Database Password=" + CommonClass.AccessPassword + ";";
                }
                    else if(dbx.dbtype == DBConnType.SQLServer)
                    {


                    // Windows authentication is tried first; if ISSQLServerAuthentication is also
                    // set, the next block replaces this string, so the SQL login form wins when
                    // both flags are on.
                    if (dbx.ISWindowsAuthentication)
                        conn = "Persist Security Info=true;Integrated Security=SSPI;" +
                        "Data Source=" + dbx.SQL_ServerName + ";" +
                        "initial catalog=" + dbx.SQL_DBNAme + ";";

                    if (dbx.ISSQLServerAuthentication)
                        conn = "Persist Security Info=False;" +
                        "User ID=" + dbx.SQL_UserID + ";" +
                        "pwd=" + dbx.SQL_Password + ";" +
                        "Data Source=" + dbx.SQL_ServerName + ";" +
                        "initial catalog=" + dbx.SQL_DBNAme + ";";


                    // Fallback when neither flag is set: a SQL login string is still produced if
                    // user, password, database and server are all non-empty. With both flags off
                    // and any of those four empty, the method returns "".
                    if (conn == "" && dbx.SQL_UserID != "" && dbx.SQL_Password != "" && dbx.SQL_DBNAme != "" && dbx.SQL_ServerName != "")
                        conn = "Persist Security Info=False;User ID=" + dbx.SQL_UserID + ";" +
                         "pwd=" + dbx.SQL_Password + ";" +
                         "Data Source=" + dbx.SQL_ServerName + ";" +
                         "initial catalog=" + dbx.SQL_DBNAme + ";";


                    return conn;
                }
                else if (dbx.dbtype == DBConnType.MySQL) //mysql Odbc MySQL ODBC 5.1 Driver
                {
                    // MySQL strings come from mySQLHelper, built from the driver name, server,
                    // port, credentials and database; PortNo is passed as its decimal text.
                    conn = mySQLHelper.GetConnectionstring(dbx.DriverName, dbx.SQL_ServerName, dbx.PortNo.ToString(), dbx.SQL_UserID, dbx.SQL_Password, dbx.SQL_DBNAme);
                    return conn;
                }

            }
            else
            {
                // Blank names and "Server" point at the catalogue file ServerDBPath +
                // serverDBname, the same string getServerDBConnection builds.
                return "Provider=Microsoft.Jet.OLEDB.4.0;data source=" + ServerDBPath + serverDBname + ";Jet OLEDB:Database Password=" + CommonClass.AccessPassword + ";";
            }
            return conn;
        }

        /// <summary>
        /// Returns the cached DBList record for a name with a freshly built connection string. A
        /// null name is treated as empty, and an empty name is forced to Access so that it resolves
        /// to the catalogue.
        /// </summary>
        public static DBData GetDBRec(string DBName)
        {
            List<DBData> dbl = fillServerDBlistData();
            if (DBName == null)
                DBName = "";
            // For an empty name this matches a DBList entry whose DBName trims to empty.
            DBData dbx = dbl.Find(item => item.DBName.Trim().ToUpper() == DBName.Trim().ToUpper());
            if (DBName == "")
            {
                // ISAccess and dbtype are set on the found record so that GetConnectionString,
                // OpenRecordSet and Excute_SQL send an empty name to the catalogue through the Jet
                // provider.
                dbx.ISAccess = true;
                dbx.dbtype = DBConnType.Access;
            }
            // The connectionstring value read from DBList is replaced on every call, so callers
            // get the string GetConnectionString builds from the current settings.
            dbx.connectionstring = GetConnectionString(DBName);
            return dbx;

        }


        /// <summary>
        /// Returns a fragment converting Fieldtxt to a whole number in the dialect of dbname's
        /// provider; "Qty" gives "CAST(Qty AS INT) " on SQL Server and "CLng(Qty) " on Access. The
        /// trailing space lets callers append the next keyword directly.
        /// </summary>
        public static string GetIntSQLFun(string dbname, string Fieldtxt)
        {
            DBConnType dbtype = CheckIDBType(dbname);
            if (dbtype == DBConnType.SQLServer)
                return "CAST(" + Fieldtxt + " AS INT) ";
            else
            if (dbtype == DBConnType.MySQL)
                return "CAST(" + Fieldtxt + " AS DECIMAL) ";
            else
                return "CLng(" + Fieldtxt + ") ";
        }

        /// <summary>
        /// Same pattern as GetIntSQLFun for fractional values. SQL Server casts to numeric(9,2),
        /// which keeps two decimals and at most seven digits before the point, while Access uses
        /// CDbl.
        /// </summary>
        public static string GetDoubleSQLFun(string dbname, string Fieldtxt)
        {
            DBConnType dbtype = CheckIDBType(dbname);
            if (dbtype == DBConnType.SQLServer)
                return "CAST(" + Fieldtxt + " AS numeric(9,2)) ";
            else
                if (dbtype == DBConnType.MySQL)
                return "CAST(" + Fieldtxt + " AS DECIMAL) ";
            else
                    return "CDbl(" + Fieldtxt + ") ";
        }

        /// <summary>
        /// Currency variant: the SQL Server and MySQL casts match GetDoubleSQLFun, and Access uses
        /// CCur.
        /// </summary>
        public static string GetCurrencySQLFun(string dbname, string Fieldtxt)
            {
            DBConnType dbtype = CheckIDBType(dbname);
            if (dbtype == DBConnType.SQLServer)
                return "CAST(" + Fieldtxt + " AS numeric(9,2)) ";
            else
                if (dbtype == DBConnType.MySQL)
            {
                    return "CAST(" + Fieldtxt + " AS DECIMAL) ";
            }
                else
                return "CCur(" + Fieldtxt + ") ";
        }

        /// <summary>
        /// Returns the first column of the first row of "Select FieldName From TableName [Where
        /// (Criteria)]" on dbname's provider. An empty result and any failure both return 0, so a
        /// caller cannot tell a stored 0 from a missing row or an error.
        /// </summary>
        public static object DLookup(string dbname, string TableName, string FieldName, string Criteria = "")
        {
            string sql = "";
            DBData dbx = GetDBRec(dbname);
            try
            {


                // FieldName is inserted verbatim, which is what lets DMax, DMin and DCount pass
                // aggregate expressions with aliases through this method.
                sql = "Select " + FieldName + " From " + TableName;

                // A blank Criteria reads over the whole table; DMax, DCount and GetNextID pass ""
                // to mean exactly that.
                if (Criteria.Trim() != "")
                    sql += " Where (" + Criteria + ")";

                DataTable dtTable = null;
                DataSet ds = new DataSet();
                // None of these connections is opened here, because DataAdapter.Fill opens a
                // closed connection and closes it again. The Fill helpers return null on error,
                // which makes ds.Tables below throw into the catch that returns 0.
                if (dbx.dbtype == DBConnType.Access)
                {
                    OleDbConnection connection = new OleDbConnection(dbx.connectionstring);
                    ds = FillDatasetOneTableOLE(connection, sql, "tab0");
                }
                else if(dbx.dbtype == DBConnType.MySQL)
                {
                    // MySQL text is rewritten first by FixMySQLStatement, which removes the
                    // bracket quoting that Access and SQL Server callers use.
                    sql = FixMySQLStatement(dbname, sql);
                    OdbcConnection connection =new OdbcConnection(dbx.connectionstring);
                    ds = FillDatasetOneTableMySQL(connection, sql, "tab0");
                }
                else 
                {
                    // Every provider other than Access and MySQL is sent to SQL Server.
                    SqlConnection connection = new SqlConnection(dbx.connectionstring);
                    ds = FillDatasetOneTableSQL(connection, sql, "tab0");
                }
                dtTable = ds.Tables[0];
                
                if (dtTable.Rows.Count > 0)
                {
                       // Returns the raw cell, which is DBNull when the stored value is null; DMax
                       // maps that to 0 but DLookup itself does not.
                       return ds.Tables[0].Rows[0][0];
                }
                else
                    return 0;

            }
            catch (Exception)
            {
                return 0;
            }
        }

        /// <summary>
        /// Maximum of FieldName, passed to DLookup as " Max(FieldName) As The_Max_Value". An
        /// aggregate over an empty table returns one row holding DBNull, which becomes 0 here; an
        /// empty Device table therefore gives 0, and GetNextID then starts at 1.
        /// </summary>
        public static object DMax(string dbname, string TableName, string FieldName, string Criteria = "")
        {
            object respnse = DLookup(dbname, TableName, " Max(" + FieldName + ") As The_Max_Value", Criteria);
            if (Microsoft.VisualBasic.Information.IsDBNull(respnse))
                return 0;
            else
                return respnse;
        }

    /// <summary>
    /// Minimum counterpart of DMax. It returns DLookup's result unchanged, so an empty table yields
    /// DBNull rather than 0.
    /// </summary>
    public static object DMin(string dbname, string TableName, string FieldName, string Criteria = "")
    {
        object respnse = DLookup(dbname, TableName, " Min(" + FieldName + ") As The_Max_Value", Criteria);
        return respnse;
    }
    /// <summary>
    /// Row count for the optional criteria, converted with AsIntegerF; errors reach the caller as 0
    /// through DLookup. AddUnkonowSerial and FixstanaloneDBINServerDB use it as an existence test.
    /// </summary>
    public static int DCount(string dbname, string TableName, string Criteria = "")
    {
        return T11.AsIntegerF(DLookup(dbname, TableName, "Count(*) As The_Total_Count", Criteria));
    }
    /// <summary>
    /// Like DCount, but Count(FieldName) counts only rows where that field is not null.
    /// </summary>
    public static int DCountF(string dbname, string TableName, string FieldName, string Criteria = "")
    {
        return T11.AsIntegerF(DLookup(dbname, TableName, "Count(" + FieldName + ") As The_Total_Count", Criteria));
    }
    /// <summary>
    /// Returns one more than the current maximum of FieldName as a boxed double, or the initial 0
    /// when the maximum's text does not parse as a number.
    /// </summary>
    public static object GetNextID(string dbname, string TableName, string FieldName, string Criteria = "")
    {
        // What type of value is being incremented?
        string KeyType = "FtInteger";
        string vtxt;
        string txt;
        object NextValue = 0;
        int tp;
        double Value;
        int uptoZ = 0;

        // Get the next automatic value
        vtxt =  T11.AsstringF(DMax(dbname, TableName, FieldName, Criteria));

        // Empty text is read as 0, so the next value becomes 1.
        if (vtxt == "")
            vtxt = "0";

        if (KeyType == "FtString")
        {
            tp = vtxt.Length - 1;
            if (int.TryParse(vtxt[tp].ToString() ,out uptoZ))
            {
                if (vtxt[tp].ToString() == "9")
                {
                    vtxt = vtxt.Replace("9", "1");
                    vtxt += "0"; // add another char
                }

                else
                {
                    txt = Microsoft.VisualBasic.Strings.Chr(Asc_(vtxt[tp]) + 1).ToString();
                    
                        vtxt = vtxt.Replace(vtxt[tp].ToString(), txt);
                }

            }

            else

                vtxt = vtxt + "1";

            NextValue = vtxt;

        }
        else if (double.TryParse(vtxt ,out Value))
        {
            // Example: a current maximum of 41 gives 42.
            NextValue = Value + 1;
            // Zero is skipped: a maximum of -1 would give 0, so 1 is returned instead.
            if (Value + 1 == 0)
                NextValue = Value + 2;
        }
        // The value is a double; callers such as AddUnkonowSerial and AddUnkonowSerialToDefaultDB
        // turn it into text with AsstringF before putting it into SQL.
        return NextValue;
    }


    /// <summary>
    /// Copies the selected columns of TableName from the Access database named by
    /// T11.GetConnectionString into the SQLite file in connString. Errors are written to the
    /// console and the method returns normally.
    /// </summary>
    public static void MigrateDBFromIntime(SQLiteConnection connection, string TableName, string FieldsNames)
    {
        try
        {
            string sql = "Select " + FieldsNames + " From  " + TableName;
            DataTable dt = new DataTable();
            using (OleDbDataAdapter accessAdapter = new OleDbDataAdapter(sql, CommonClass.T11.GetConnectionString()))
            {
                // With AcceptChangesDuringFill false every filled row stays in the Added state,
                // which is what makes Update below send each one as an INSERT.
                accessAdapter.AcceptChangesDuringFill = false;
                accessAdapter.Fill(dt);
            }
            // The SQLite adapter's select uses the same column list as the Access read, and
            // SQLiteCommandBuilder derives the INSERT from it, so every listed column must exist
            // in both databases.
            using (SQLiteDataAdapter sqlAdapter = new SQLiteDataAdapter(sql, SqliteHelper2.connString))
            {
                SQLiteCommandBuilder sqlBuilder = new SQLiteCommandBuilder(sqlAdapter);
                sqlAdapter.InsertCommand = sqlBuilder.GetInsertCommand();

                 // Update inserts each Added row in turn; a failing row raises out of Update into
                 // the catch, and rows inserted before it stay.
                 int updatedRows = sqlAdapter.Update(dt);
            }
        }
        catch(Exception ex)
        {
            CommonClass.ConsoleWrite("error:" + ex.Message.ToString());
        }
    }

    /// <summary>
    /// Access date literal with '#' delimiters and '/' between year, month and day. Parts are not
    /// zero-padded, so month 3 and day 5 end the literal with "/3/5#".
    /// </summary>
    public static string SqlAccessSqlDate(DateTime dateDate)
    {
        return "#" + dateDate.Year.ToString() + "/" + dateDate.Month.ToString() + "/" + dateDate.Day.ToString() + "#";
    }
    /// <summary>
    /// Builds a date-time literal whose form depends on the provider CheckIDBType reports for
    /// dbName; MigrateDBToIntime uses it for date columns.
    /// </summary>
    public static string SqlAccessSqlDatetime(string dbName, DateTime dateDate)
    {
        DBConnType dbtype = SqliteHelper2.CheckIDBType(dbName);
        if (dbtype != DBConnType.SqlLite)
        {
            return "'" + dateDate.Year.ToString() + "-" + dateDate.Month.ToString() + "-" + dateDate.Day.ToString() + " " + CommonClass.T11.Int2Str(dateDate.Hour, 2) + ":" + CommonClass.T11.Int2Str(dateDate.Minute, 2)+ ":" + CommonClass.T11.Int2Str(dateDate.Second, 2) + "'";

        }
        else
        if (dbtype != DBConnType.SQLServer)
        {
            return "  convert(datetime,'" +dateDate.Year.ToString() + "-" + dateDate.Month.ToString()+"-"+dateDate.Day.ToString()+" " +CommonClass.T11.Int2Str( dateDate.Hour,2)+":"+CommonClass.T11.Int2Str( dateDate.Minute,2)+":"+CommonClass.T11.Int2Str(dateDate.Second,2) + "',5)";
        }
        else
        {

            return "#" + dateDate.Year.ToString() + "/" + dateDate.Month.ToString() + "/" + dateDate.Day.ToString() + " " + CommonClass.T11.Int2Str(dateDate.Hour, 2) + ":" + CommonClass.T11.Int2Str(dateDate.Minute, 2)+ ":" + CommonClass.T11.Int2Str(dateDate.Second, 2) + "#";
        }

    }
    /// <summary>
    /// Reports whether "select FieldName from tableName" runs on the server catalogue:
    /// OpenRecordSet with an empty name is forced to Access by GetDBRec, and OpenRecordSetOLE
    /// returns null when the table or column is missing. Passing "*" tests only for the table,
    /// which is how createserverDBTables uses it.
    /// </summary>
    public static bool CheckIfTableFieldsExist(string dbname, string tableName, string FieldName, string fieldAddst = "")
    {
        StringBuilder sb = new StringBuilder();
        sb.Append("select  " + FieldName);
        sb.Append("  from  " + tableName );
        try
        {
            
            DataTable dt = OpenRecordSet("", sb.ToString());
            if (dt == null)
                return false;

            return true;


        }
        catch
        {
            return false;
        }
    }

    /// <summary>
    /// SQLite form of the probe: ExecuteReader throws when the table or column is missing, which
    /// maps to false. Disposing the reader closes its connection because ExecuteReader opens it
    /// with CommandBehavior.CloseConnection. openDataBase calls this before each ALTER TABLE.
    /// </summary>
    public static bool CheckIfTableFieldsExist(string dbname, SQLiteConnection connection, string tableName, string FieldName, string fieldAddst = "")
    {
        StringBuilder sb = new StringBuilder();
        sb.Append("select  " + FieldName);
        sb.Append("  from  " + tableName );
        try
        {
            using (SQLiteDataReader sqliteDataReader = SqliteHelper2.ExecuteReader(dbname, sb.ToString()))
            {
                return true;
            }


        }
        catch
        {
            return false;
        }
    }

    /// <summary>
    /// Rewrites statement text for MySQL only; for any other provider the SQL comes back unchanged.
    /// Example: "Select Count ([ID]) From dbo.[Device]" loses its brackets, is lowercased, drops
    /// "dbo." and closes the gap, ending as "select count(id) from device".
    /// </summary>
    public static string FixMySQLStatement(string DBname, string SQL)
    {
        // GetDBRec rebuilds the connection string on each call, so every rewrite costs a cache
        // lookup and a string build.
        if (GetDBRec(DBname).dbtype == DBConnType.MySQL)
        {
            SQL = SQL.Replace("[", "");
            SQL = SQL.Replace("]", "");
            // The whole text is lowercased, quoted values included, before the replacements below,
            // which is why those replacements only need lower-case patterns.
            SQL = SQL.ToLower();

            // dbo.dayname is renamed to daynames before the general "dbo." removal, which would
            // otherwise leave plain dayname.
            SQL = SQL.Replace("dbo.dayname", "dbo.daynames");
            SQL = SQL.Replace("dbo.", "");
            SQL = SQL.Replace("dbo.", "");
            // Closes the gap before the parenthesis of count, min and max, so "count (" becomes
            // "count(".
            SQL = SQL.Replace("count (", "count(");
            SQL = SQL.Replace("min (", "min(");
            SQL = SQL.Replace("max (", "max(");
        }

        return SQL;
    }
        /// <summary>
        /// Runs a ';'-separated script on an Access connection one statement at a time, without a
        /// transaction. A null conn is built from dbname's record, and the connection is opened if
        /// closed and closed again before returning. The first failing statement makes it return
        /// false, leaving earlier statements applied.
        /// </summary>
        public static bool Excute_SQLOLE(string dbname, OleDbConnection conn, String SQL)
        {
           
            
            if (conn == null)
            {
                conn = new OleDbConnection(GetDBRec(dbname).connectionstring);
            }

            if (conn.State == ConnectionState.Closed)
                conn.Open();
            OleDbCommand cmd = null;
            
            string vtoken = "";
            
            // A blank script counts as success with nothing run.
            if (SQL.Trim() == "")
                return true;

            while (true)
            {
                // Get token until ; if found
                vtoken = T11.GetToken(ref SQL, ";");

                // The loop ends at the first blank token, which is how the end of the script is
                // detected.
                if (vtoken.Trim() == "")
                {
                    break;
                }
                // Each statement gets its own command on the same open connection.
                cmd = conn.CreateCommand();
                cmd.CommandText = vtoken;

                try
                {

                    cmd.ExecuteNonQuery();

                }
                catch (Exception ex)
                {
                        // The error text is logged together with the failing statement and also
                        // stored in T11.ErrorException, where callers can read why false came
                        // back.
                        CommonClass.T11.AddToLog("Excute_SQL ole:" + ex.Message + ":" + vtoken + ":" + SQL, 0);
                        CommonClass.T11.ErrorException = ex.Message;

                        cmd.Dispose();
                        conn.Close();
                        return false;
                }
            }



            // Cleanup errors are swallowed, so a script whose statements all ran still reports
            // true.
            try
            {
                cmd.Dispose();
                conn.Close();
                return true;
            }
            catch (Exception)
            {
                return true;
            }
        }
        /// <summary>
        /// SQL Server twin of Excute_SQLOLE: same splitting on ';', same stop-at-first-error rule,
        /// same logging into T11.ErrorException, and no transaction around the statements.
        /// </summary>
        public static bool ExcuteSQL(string DBname, SqlConnection conn, String SQL)
        {
            if (conn == null)
            {
                conn = new SqlConnection(GetDBRec(DBname).connectionstring);
            }

            if (conn.State == ConnectionState.Closed)
                conn.Open();
            SqlCommand cmd = null;
            string vtoken = "";
            if (SQL.Trim() == "")
                return true;
            while (true)
            {
                // Get token until ; if found
                vtoken = T11.GetToken(ref SQL, ";");

                if (vtoken.Trim() == "")
                {
                    break;
                }
                cmd = conn.CreateCommand();
                cmd.CommandText = vtoken;
                try
                {

                    cmd.ExecuteNonQuery();

                }
                catch (Exception ex)
                {
                        CommonClass.T11.AddToLog("Excute_SQL ole:" + ex.Message + ":" + SQL, 0);
                        CommonClass.T11.ErrorException = ex.Message;

                        cmd.Dispose();
                        conn.Close();
                        return false;
                }
            }



            try
            {
                cmd.Dispose();
                conn.Close();
                return true;
            }
            catch (Exception)
            {
                return true;
            }
        }
        /// <summary>
        /// ODBC twin of Excute_SQLOLE used for MySQL; when called through Excute_SQL the text has
        /// already been rewritten by FixMySQLStatement.
        /// </summary>
        public static bool ExcuteMySQL(string DBname, OdbcConnection conn, String SQL)
    {
        if (conn == null)
        {
            conn = new OdbcConnection(GetDBRec(DBname).connectionstring);
        }

        if (conn.State == ConnectionState.Closed)
            conn.Open();
        OdbcCommand cmd = null;
        string vtoken = "";
        if (SQL.Trim() == "")
            return true;
        while (true)
        {
            // Get token until ; if found
            vtoken = T11.GetToken(ref SQL, ";");

            if (vtoken.Trim() == "")
            {
                break;
            }
            cmd = conn.CreateCommand();
            cmd.CommandText = vtoken;
            try
            {

                cmd.ExecuteNonQuery();

            }
            catch (Exception ex)
            {
                    CommonClass.T11.AddToLog("Excute_SQL ole:" + ex.Message + ":" + SQL, 0);
                    CommonClass.T11.ErrorException = ex.Message;

                    cmd.Dispose();
                    conn.Close();
                    return false;
            }
        }



        try
        {
            cmd.Dispose();
            conn.Close();
            return true;
        }
        catch (Exception)
        {
            return true;
        }
    }
    /// <summary>
    /// Main entry for running statements on a named database: rewrites for MySQL, then picks the
    /// runner from the record's dbtype, sending every type other than Access and MySQL to SQL
    /// Server. Each call creates a new connection, which the runner closes.
    /// </summary>
    public static bool Excute_SQL(string DBname, String SQL)
        {
            // FixMySQLStatement leaves the text alone unless DBname is a MySQL database.
            SQL = FixMySQLStatement(DBname, SQL);
            DBData dbx = GetDBRec(DBname);
            if (dbx.dbtype == DBConnType.Access)
            {
                OleDbConnection conn = new OleDbConnection(GetConnectionString(DBname));
                return Excute_SQLOLE(DBname, conn, SQL);
            }
            else
            if (dbx.dbtype == DBConnType.MySQL)
            {
                OdbcConnection conn =new OdbcConnection(GetConnectionString(DBname));
                return ExcuteMySQL(DBname, conn, SQL);
            }
            else
            {
                SqlConnection conn = new SqlConnection(GetConnectionString(DBname));
                return ExcuteSQL(DBname, conn, SQL);
            }

        
    }
    /// <summary>
    /// Runs a script and returns 1 or 0 instead of a bool. In server mode, or for the catalogue
    /// name "Server", it goes through Excute_SQL; in client mode any other name runs on the Access
    /// database named by T11.GetConnectionString, regardless of dbName.
    /// </summary>
    public static int Exec_S_Access(string dbName, string SQLstr)
    {
        if (CommonClass.gConnRec.Iservermode)
        {
            int result = 0;
            if (Excute_SQL(dbName, SQLstr))
                result = 1;
            return result;
        }
        else
        {
            if (dbName == "Server")
            {
                int result = 0;
                if (Excute_SQL(dbName, SQLstr))
                    result = 1;
                return result;
            }
            else
            {
                // Client mode splits on ';' with delimsemi and runs each non-empty piece; the
                // script "A;B;" gives "A", "B" and "", and the empty piece is skipped.
                string connstr = T11.GetConnectionString();
                OleDbConnection conn = new OleDbConnection(connstr);
                conn.Open();
                if (conn.State == ConnectionState.Closed) return 0;
                if (SQLstr.Trim() == "") return 0;
                int result = 0;
                string[] statements = SQLstr.Split(delimsemi);

                foreach (string vtoken in statements)
                {
                    if (vtoken.Length > 0)
                    {
                        // result becomes 1 as soon as one piece succeeds, so a script where only
                        // some statements ran still returns 1.
                        if (T11.Excute_SQLOLE(conn, vtoken)) result = 1;
                    }
                }
                if (conn.State != ConnectionState.Closed)
                    conn.Close();

                return result;
            }
        }
    }
    /// <summary>
    /// Runs a statement on the SQLite file for dbname, first creating that file and its schema if
    /// it is missing, and returns the affected row count.
    /// </summary>
    public static int Exec_S(string dbname, string SQLstr)
    {
        checkIfDBSQLExist(dbname);
        StringBuilder sb = new StringBuilder();
        sb.Append(SQLstr);
        return ExecuteNonQuery(dbname, ConnString(dbname), sb.ToString());
    }

    /// <summary>
    /// Fills a DataTable from query on dbname's database. The branch is chosen by ISAccess first
    /// and dbtype second; a non-Access record whose dbtype is neither SQL Server nor MySQL yields
    /// an empty table. Provider errors are not caught here and reach the caller.
    /// </summary>
    public static DataTable GetData(string dbname, string query)
    {
        string connectionString = GetConnectionString(dbname);
        bool Access = false;
        DBData dbx = GetDBRec(dbname);
        Access = dbx.ISAccess;
        DataTable dt = new DataTable();
        if (!Access)
        {
            if (dbx.dbtype == DBConnType.SQLServer)
            {
                // Fill opens the closed connection and closes it again; the using blocks then
                // dispose the connection, command and adapter.
                using (SqlConnection conn = new SqlConnection(connectionString))
                {
                    using (SqlCommand cmd = new SqlCommand(query))
                    {
                        using (SqlDataAdapter sda = new SqlDataAdapter())
                        {
                            cmd.CommandType = CommandType.Text;
                            cmd.Connection = conn;
                            sda.SelectCommand = cmd;
                            dt = new DataTable();

                            sda.Fill(dt);
                            return dt;
                        }
                    }
                }
            }
            else
                if (dbx.dbtype == DBConnType.MySQL)
            {
                using (OdbcConnection conn = new OdbcConnection(connectionString))
                {
                    using (OdbcCommand cmd = new OdbcCommand(query))
                    {
                        using (OdbcDataAdapter sda = new OdbcDataAdapter())
                        {
                            cmd.CommandType = CommandType.Text;
                            cmd.Connection = conn;
                            sda.SelectCommand = cmd;
                            dt = new DataTable();

                            sda.Fill(dt);
                            return dt;
                        }
                    }
                }
            }
        }
        else
        {

            using (OleDbConnection conn = new OleDbConnection(connectionString))
            {
                using (OleDbCommand cmd = new OleDbCommand(query))
                {
                    using (OleDbDataAdapter sda = new OleDbDataAdapter())
                    {
                        cmd.CommandType = CommandType.Text;
                        cmd.Connection = conn;
                        sda.SelectCommand = cmd;
                        dt = new DataTable();

                        sda.Fill(dt);
                        return dt;
                    }
                }
            }
        }
        return dt;
    }
    /// <summary>
    /// Adds one TreeView node per row of dtParent and recurses into each node's children with a
    /// fresh query. Node text is the integer of v_Field, optionally followed by ':' and En_Field
    /// (decrypted when Dcrpt is set), and the part before the first ':' is read back as the node
    /// id. Example: v_Field 12 and En_Field "Sales" give "12:Sales", id 12, and children come from
    /// rows where Parent_ = 12.
    /// </summary>
    public static void PopulateTreeView(string dbname, ref TreeView TreeView1, string Cri, DataTable dtParent, int parentId, TreeNode treeNode, string SelectedFields, string tableName, string Parent_, string v_Field, string ar_Field, string En_Field, bool Dcrpt = false, bool Showv_FieldinText = false)
    {
        foreach (DataRow row in dtParent.Rows)
        {
            TreeNode child;
            if (Dcrpt)
                if (Showv_FieldinText)
                    child = new TreeNode(T11.AsstringF(T11.AsIntegerF(row[T11.GetFiedName(v_Field)])) + ":" + T11.DecryptStr(row[T11.GetFiedName(En_Field)].ToString()));
                else
                    child = new TreeNode(T11.AsstringF(T11.AsIntegerF(row[T11.GetFiedName(v_Field)])));
            else
                if (Showv_FieldinText)
                child = new TreeNode(T11.AsstringF(T11.AsIntegerF(row[T11.GetFiedName(v_Field)])) + ":" + row[T11.GetFiedName( En_Field)].ToString());
            else
                child = new TreeNode(T11.AsstringF(T11.AsIntegerF(row[T11.GetFiedName(v_Field)])));

            // The id is taken from the node text rather than the row, so it is the integer form of
            // v_Field even when En_Field is appended.
            string[] dtextarray = child.Text.Split(':');
            string dtext = dtextarray[0];
            // parentId 0 marks the top call from FillTreeView, whose nodes go into the root
            // collection; deeper calls pass the non-zero id of the parent, and their nodes go
            // under treeNode.
            if (parentId == 0)
            {
                TreeView1.Nodes.Add(child);
                // Id 0 is not expanded: with FillTreeView's top-level parentId of 0, querying
                // children of 0 would load the root rows again and recurse without end.
                if (T11.AsIntegerF(dtext) == 0)
                {

                }
                else
                {
                    // Children keep the caller's criterion Cri, and the recursion runs only when
                    // the query returned rows.
                    DataTable dtChild = GetData(dbname, "select " + SelectedFields + "  from " + tableName + " WHERE  (" + Cri + ") and " + Parent_ + "= " + T11.AsstringF(dtext));
                    if (dtChild.Rows.Count > 0)
                        PopulateTreeView(dbname, ref TreeView1, Cri, dtChild, T11.AsIntegerF(dtext), child, SelectedFields, tableName, Parent_, v_Field, ar_Field, En_Field, Dcrpt, Showv_FieldinText);
                }
            }
            else
            {
                // treeNode is non-null on this path, because only FillTreeView passes null and it
                // does so together with parentId 0.
                treeNode.Nodes.Add(child);
                if (T11.AsIntegerF(dtext) == 0)
                {

                }
                else
                {
                    DataTable dtChild = GetData(dbname, "select " + SelectedFields + "    from " + tableName + " WHERE   (" + Cri + ") and " + Parent_ + " = " + T11.AsstringF(dtext));
                    if (dtChild.Rows.Count > 0)
                        PopulateTreeView(dbname, ref TreeView1, Cri, dtChild, T11.AsIntegerF(dtext), child, SelectedFields, tableName, Parent_, v_Field, ar_Field, En_Field, Dcrpt, Showv_FieldinText);
                }
            }
            // Pumps UI messages after each node so a large tree keeps the window responsive while
            // it loads.
            System.Windows.Forms.Application.DoEvents();
        }
    }
    

    /// <summary>
    /// Clears TreeView1 and rebuilds it from the rows whose Parent_ equals parentId and that
    /// satisfy Cri. Those rows are attached at the root, because PopulateTreeView is started with
    /// parentId 0 whatever value was passed here. Failures are logged and the nodes already added
    /// stay.
    /// </summary>
    public static void FillTreeView(string dbname, ref TreeView TreeView1, string Cri, string SelectedFields, string tableName, string Parent_, int parentId, string v_Field, string ar_Field, string En_Field, bool Dcrpt = false, bool Showv_FieldinText = false)
    {
        try
        {
            TreeView1.Nodes.Clear();
            string sql = "select " + SelectedFields + " from " + tableName + " where (" + Cri + ") and(  " + Parent_ + "= " + T11.IntToStr(parentId) + ")";

            DataTable dtPerent = GetData(dbname, sql);

            PopulateTreeView(dbname, ref TreeView1, Cri, dtPerent, 0, null, SelectedFields, tableName, Parent_, v_Field, ar_Field, En_Field, Dcrpt, Showv_FieldinText);
        }

        catch (Exception ex)
        {
            CommonClass.T11.AddToLog(ex.Message, 0);


        }
    }
    /// <summary>
    /// Latin-1 byte of a character, so 'A' gives 65 and 'é' gives 233; characters outside Latin-1
    /// become '?' (63) through the encoder's default replacement.
    /// </summary>
    public static byte Asc_(char src)
    {
        return System.Text.Encoding.GetEncoding("iso-8859-1").GetBytes(src.ToString())[0];
    }

    // Chr/ChrW
    public static char Chr_(byte src)
    {
        // Inverse of Asc_: each byte maps to the character with the same code point, so 65 gives
        // 'A'.
        return System.Text.Encoding.GetEncoding("iso-8859-1").GetChars(new byte[] { src })[0];
    }
    ///注册码管理
    public static string GetRegistryCode()
    {
        // Returns a 10-character code drawn from a 62-character pool built in strG as A–Z, then
        // 0–9, then a–z. Each character uses four bytes from the cryptographic generator reduced
        // modulo 62; a value of 65 gives index 3, the letter 'D'. Code starts null, and string
        // concatenation treats that as empty.
        string Code = null;
        List<string> strG = new List<string>();
        for (int i = 65; i <= 90; i++)
        {
            char ch = (char)i;
            strG.Add(ch.ToString());

        }


        char[] num = new char[10];

        for (int j = 48; j <= 57; j++)
        {
            char ch = (char)j;
            strG.Add(ch.ToString());
            num[j - 48] = ch;
        }

        for (int k = 97; k <= 122; k++)
        {
            char ch = (char)k;
            strG.Add(ch.ToString());
        }
        using (System.Security.Cryptography.RandomNumberGenerator ran = System.Security.Cryptography.RandomNumberGenerator.Create())
        {
            byte[] buffer = new byte[4];
            for (int z = 0; z < 10; z++)
            {
                ran.GetBytes(buffer);
                int index = (int)(BitConverter.ToUInt32(buffer, 0) % (uint)strG.Count);
                Code += (strG[index]);

            }
        }

        return Code;

    }
    /// <summary>
    /// Creates a device record in dbname for a new serial with default settings and a fresh
    /// registry code. Returns true only when DeviceDal.Update reports at least one row; an empty
    /// argument, an existing serial or any exception gives false.
    /// </summary>
    public static bool AddNewDevice(string dbname, string DevSerial)
    {
        if (string.IsNullOrEmpty(DevSerial) || string.IsNullOrEmpty(dbname))
        {
            return false;

        }
        Model.DeviceModel deviceModel1 = new Model.DeviceModel();
        // An existing device with this trimmed serial is left untouched and the method returns
        // false, so calling it twice for one serial adds the device once.
        if ((deviceModel1 = Dal.DeviceDal.Get(dbname, DevSerial.Trim())) == null)
        {
            deviceModel1 = new Model.DeviceModel();

            deviceModel1.DevSN = DevSerial.Trim();
            deviceModel1.DeviceSN = DevSerial.Trim();
            deviceModel1.TimeZone = "+03:00";
            deviceModel1.DevName = "Iclock600";
            // TransFlag and TransTables hold tab-separated lists; Trim only strips the ends, so
            // the inner tabs stay.
            deviceModel1.TransFlag = "TransData AttLog\tOpLog\tAttPhoto\tEnrollUser\tChgUser\tEnrollFP\tChgFP\tFACE".Trim();
            deviceModel1.DevIP = "192.168.1.201";
            deviceModel1.RegistryCode = SqliteHelper2.GetRegistryCode();
            deviceModel1.TransTables = "User\tTransaction".Trim();
            
            try
     
            {
                // Update writes the new record; an exception from it is swallowed and reported as
                // false.
                if (Dal.DeviceDal.Update(dbname, deviceModel1) > 0)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch
            {

            }
            return false;



        }
        return false;
    }
    /// <summary>
    /// Rebuilds the catalogue Device rows of every cached database and makes sure each database's
    /// SQLite file exists. Each entry has its own try blocks, so one failing database does not stop
    /// the rest.
    /// </summary>
    public static void fixallAccessControlDevices()
    {
        List<DBData> dbl = fillServerDBlistData();
        for (int i = 0; i < dbl.Count; i++)
        {
            try
            {
                // Entries named "0" are skipped entirely; "Server" skips only the Device rebuild
                // and still gets its SQLite check.
                if (dbl[i].DBName != "0")

                {
                    // DBID is passed as checkclockSerials' Emp_Id, which it writes as the DBID of
                    // the rows it creates.
                    try
                    { if (dbl[i].DBName != "Server") checkclockSerials(dbl[i].DBName, dbl[i].DBID.ToString()); }
                    catch (Exception ex)
                    {
                            CommonClass.T11.AddToLog("fixallAccessControlDevices:" + dbl[i].DBName+":" + ex.Message.ToString(),0);
                    }
                    checkIfDBSQLExist(dbl[i].DBName);
                  
                }

                
            }
            catch { }
        }
    }
    public static bool AddAccessControlDevices(string dbName)
    {
        return false;
    }
    /// <summary>
    /// Adds an unknown serial as a device of the default database chosen in the INI file and
    /// mirrors it into the catalogue Device table. Returns true only when a default name is set and
    /// AddNewDevice adds the device; otherwise, or on any exception, false.
    /// </summary>
    public static bool AddUnkonowSerialToDefaultDB(string DevSerial, string rem)
    {
        try
        {
            string defaultselectedDB = GetDefaultDBSelectedName();


            if (defaultselectedDB != "")
            {
                {
                    DBData drx = GetDBRec(defaultselectedDB);
                    if (AddNewDevice(defaultselectedDB, DevSerial))
                    {
                        // The next ID is taken from the default database's Device table, while the
                        // insert below goes to the catalogue because Excute_SQL is called with an
                        // empty name.
                        string lastid = T11.AsstringF(GetNextID(defaultselectedDB, "Device", "ID", ""));
                        // DBID comes from the default database's DBList record, tying the
                        // catalogue row to that database for GetdDirectSerialDBNameLimited.
                        string sql = "Insert Into [Device](" +
                        "  [ID] " +
                        ",[DBID]" +
                        ",[DevName] " +
                        ",[GroupName] " +
                        ", [Is_Active] " +
                        ", [Is_Group] " +
                        ", [Parent_ID]" +
                        ",DevIP" +
                        ",[TimeZone]" +
                        ",[TransFlag],[DevSN])" +
                        " Values (" +
                        lastid + " , " +
                        drx.DBID.ToString() +
                        ", " +
                        T11.QuotedStr("") +
                        ", " +
                        T11.QuotedStr("") +
                      " ,0,0,0," +
                        T11.QuotedStr("") +
                        "," +
                        T11.QuotedStr("") +
                        "," +
                        T11.QuotedStr("") +
                        "," +
                         T11.QuotedStr(DevSerial) +
                        ")";
                        // The insert's success is not checked; true is returned once AddNewDevice
                        // has succeeded.
                        Excute_SQL("", sql);

                        return true;
                    }

                }
            }
        }
        catch { }
        return false;
    }
    public static void AddUnkonowSerial(string DevSerial, string rem)
    {
            // Records a serial no database claimed in the catalogue's UnkownDevices table with
            // DBID 0, once per serial: an existing row with the same DevSN makes it return without
            // changes.
            if (DCount("", "UnkownDevices", "[DevSN]=" + T11.QuotedStr(DevSerial)) > 0)
                return;
            else
            {
                // The next ID comes from the same table, so IDs there count up from 1.
                string lastid = T11.AsstringF(GetNextID("", "UnkownDevices", "ID", ""));
                string sql = "Insert Into [UnkownDevices](" +
                "  [ID] " +
                ",[DBID]" +
                ",[DevName] " +
                ",[GroupName] " +
                ", [Is_Active] " +
                ", [Is_Group] " +
                ", [Parent_ID]" +
                ",DevIP" +
                ",[TimeZone]" +
                ",[TransFlag],[DevSN])" +
                " Values (" +
                lastid + " , " +
                "0" +
                ", " +
                T11.QuotedStr("") +
                ", " +
                T11.QuotedStr("") +
              " ,0,0,0," +
                T11.QuotedStr("") +
                "," +
                T11.QuotedStr("") +
                "," +
                T11.QuotedStr("") +
                "," +
                 T11.QuotedStr(DevSerial) +
                ")";
                Excute_SQL("", sql);
            }
    }
    /// <summary>
    /// Lists the active serial entries (Active not 0) of dbname as clock records tagged with the
    /// trimmed database name. Any error, including a null table from OpenRecordSet, ends the scan
    /// and returns what was collected so far.
    /// </summary>
    public static List<TClock_record> GetSerialLimited(string dbname)
    {
        List<TClock_record> tclist = new List<TClock_record>();
        try
        {
            DataTable oRecordVtYear2 = OpenRecordSet(dbname, 
                ("Select * from ZKDeviceSerials where [Active]<>0"));
            if (oRecordVtYear2.Rows.Count > 0)
            {

                foreach (DataRow row in oRecordVtYear2.Rows)
                {
                    TClock_record tk = new TClock_record();
                    tk.DeviceID = T11.AsstringF(row["DeviceId"]);
                    tk.ClockName = T11.AsstringF(row["DeviceName"]);
                    tk.ClockSerial = T11.AsstringF(row["Clock_Serial"]);
                    tk.DBName = dbname.Trim();
                    tclist.Add(tk);
                    System.Windows.Forms.Application.DoEvents();
                }

            }
        }
        catch { }
        return tclist;
    }
    /// <summary>
    /// Finds a serial's database through the catalogue: DBID from Device by DevSN, then DBName from
    /// DBList by that DBID. DLookup returns 0 on a miss or error, so an unknown serial looks up
    /// DBID 0; dbname is reset to "" first so an exception before the assignment leaves it empty.
    /// </summary>
    public static void GetdDirectSerialDBNameLimited(string DevSerial, ref string dbname)
    {
        dbname = "";
        try
        {

            int dbid = T11.AsIntegerF(DLookup("", "Device", "DBID", "[DevSN]=" + T11.QuotedStr(DevSerial.Trim())));

            dbname = T11.AsstringF(DLookup("", "DBList", "DBName", "[DBID]=" + dbid.ToString()));
        }
        catch { }
       
    }
    /// <summary>
    /// Lists the Clocks rows of dbname that carry a serial, skipping blank and "0" serials, as
    /// clock records tagged with the trimmed database name. Errors end the scan and return the
    /// records gathered so far.
    /// </summary>
    public static List<TClock_record> GetClockLimited(string dbname)
    {
        List<TClock_record> tclist = new List<TClock_record>();

        try
        {
            DataTable oRecordVtYear2 = OpenRecordSet(dbname, ("Select * from Clocks"));
            if (oRecordVtYear2.Rows.Count > 0)
            {

                foreach (DataRow row in oRecordVtYear2.Rows)
                {
                    if ((T11.AsstringF(row["Clock_Serial"]) != "") && T11.AsstringF(row["Clock_Serial"]) != "0")
                    {
                        TClock_record tk = new TClock_record();
                        tk.DeviceID = T11.AsstringF(row["Clock_ID"]);
                        tk.ClockName = T11.AsstringF(row["Clock_Name"]);
                        tk.ClockSerial = T11.AsstringF(row["Clock_Serial"]);
                        tk.DBName = dbname.Trim();
                        tclist.Add(tk);
                    }
                    System.Windows.Forms.Application.DoEvents();
                }

            }

        }
        catch { }
        return tclist;
    }
    /// <summary>
    /// Replaces the catalogue Device rows of one database, whose DBID is Emp_Id, with one row per
    /// known clock or serial, then stores which source was used in that database's DBList Remark.
    /// Licence flags pick the source; with none set, the first non-empty of the active serial list,
    /// the Clocks table and DeviceDal's device list is used.
    /// </summary>
    public static void checkclockSerials(string dbname, string Emp_Id)
        {

            // The delete runs once a source has been chosen; in the unlicensed branch a database
            // with no devices in any source keeps its existing rows.
            string sql = "delete from [Device]   where  [DBID] = " + T11.IntAsStrF(Emp_Id) + ";";
            string Config = "";
            // Serial-limited and key-access licences both rebuild from the active serial list even
            // when it is empty, so an empty list leaves the database with no catalogue devices.
            if (CommonClass.serverRec.ISSerialLimited || CommonClass.serverRec.ISKeyAccess)
            {
               Excute_SQL("", sql);
                string dbnamen = "";
                string conn = GetConnectionStringFromDefaultINI(ref dbnamen);
               
                List<TClock_record> tk = GetSerialLimited(dbname);

                for (int i = 0; i < tk.Count; i++)
                {
                    // Rows are numbered from 1 for each database, so ID is unique only together
                    // with DBID. Each row is active (-1), not a group (0), with Parent_ID 1,
                    // GroupName set to the database name and DevSN set to the serial; three
                    // serials for DBID 7 give rows 1, 2 and 3 with DBID 7.
                    sql = "Insert Into [Device](" +
                             "  [ID] " +
                             ",[DBID]" +
                             ",[DevName] " +
                             ",[GroupName] " +
                             ", [Is_Active] " +
                              ",[Is_Group] " +
                             ", [Parent_ID]" +
                             ",DevIP" +
                             ",[TimeZone]" +
                             ",[TransFlag],DevSN)" +
                             " Values (" +
                             (i + 1) + " , " +
                             Emp_Id +
                             ", " +
                             T11.QuotedStr(tk[i].DBName) +
                             ", " +
                             T11.QuotedStr("") +
                             " ,"
                             + T11.IIf(true, "-1", "0") +
                             ","
                             + T11.IIf(false, "-1", "0") +
                             ", 1," +
                             T11.QuotedStr("") +
                             "," +
                             T11.QuotedStr("") +
                             "," +
                             T11.QuotedStr("") +
                             "," +
                              T11.QuotedStr(tk[i].ClockSerial) +
                             ")";

                    // Each row is a separate statement on the catalogue; a failed insert is logged
                    // by the runner and the loop goes on.
                    Excute_SQL("", sql);
                }
                // This label reaches DBList.Remark through the update at the end of the method.
                Config = "ISSerialLimited";


            }
            else if (CommonClass.serverRec.ISClockLimited)
            {
                // Clock-limited licences rebuild from the Clocks table, again deleting first even
                // when no clock has a serial.
                Excute_SQL("", sql);
                string dbnamen = "";
                string conn = GetConnectionStringFromDefaultINI(ref dbnamen);
                
                List<TClock_record> tk = GetClockLimited(dbname);
                for (int i = 0; i < tk.Count; i++)
                {
                    sql = "Insert Into [Device](" +
                               "  [ID] " +
                               ",[DBID]" +
                               ",[DevName] " +
                               ",[GroupName] " +
                               ", [Is_Active] " +
                              ",[Is_Group] " +
                               ", [Parent_ID]" +
                               ",DevIP" +
                               ",[TimeZone]" +
                               ",[TransFlag],DevSN)" +
                               " Values (" +
                               (i + 1) + " , " +
                               Emp_Id +
                               ", " +
                               T11.QuotedStr(tk[i].DBName) +
                               ", " +
                               T11.QuotedStr("") +
                               " ,"
                               + T11.IIf(true, "-1", "0") +
                               ","
                               + T11.IIf(false, "-1", "0") +
                               ", 1," +
                               T11.QuotedStr("") +
                               "," +
                               T11.QuotedStr("") +
                               "," +
                               T11.QuotedStr("") +
                               "," +
                            T11.QuotedStr(tk[i].ClockSerial) +
                               ")";

                    Excute_SQL("", sql);
                }
                Config = "ISClockLimited";
            }
            else
            {
                // Without a licence flag the active serial list is tried first, and the delete
                // runs only if it has entries.
                List<TClock_record> tk = GetSerialLimited(dbname);
                if (tk.Count > 0)
                {
                    Excute_SQL("", sql);
                    for (int i = 0; i < tk.Count; i++)
                    {
                        sql = "Insert Into [Device](" +
                                   "  [ID] " +
                                   ",[DBID]" +
                                   ",[DevName] " +
                                   ",[GroupName] " +
                                   ", [Is_Active] " +
                                    ",[Is_Group] " +
                                   ", [Parent_ID]" +
                                   ",DevIP" +
                                   ",[TimeZone]" +
                                   ",[TransFlag],DevSN)" +
                                   " Values (" +
                                   (i + 1) + " , " +
                                   Emp_Id +
                                   ", " +
                                   T11.QuotedStr(tk[i].DBName) +
                                   ", " +
                                   T11.QuotedStr("") +
                                   " ,"
                                   + T11.IIf(true, "-1", "0") +
                                   ","
                                   + T11.IIf(false, "-1", "0") +
                                   ", 1," +
                                   T11.QuotedStr("") +
                                   "," +
                                   T11.QuotedStr("") +
                                   "," +
                                   T11.QuotedStr("") +
                                   "," +
                                   T11.QuotedStr(tk[i].ClockSerial) +
                                   ")";

                        Excute_SQL("", sql);
                    }
                    Config = "ISSerialLimited";
                }
                else
                {
                    // The Clocks table is the next source; the label recorded is still
                    // ISSerialLimited.
                    tk = GetClockLimited(dbname);
                    if (tk.Count > 0)
                    {
                        Excute_SQL("", sql);

                        for (int i = 0; i < tk.Count; i++)
                        {
                            sql = "Insert Into [Device](" +
                                       "  [ID] " +
                                       ",[DBID]" +
                                       ",[DevName] " +
                                       ",[GroupName] " +
                                       ", [Is_Active] " +
                                        ",[Is_Group] " +
                                       ", [Parent_ID]" +
                                       ",DevIP" +
                                       ",[TimeZone]" +
                                       ",[TransFlag],DevSN)" +
                                       " Values (" +
                                       (i + 1) + " , " +
                                       Emp_Id +
                                       ", " +
                                       T11.QuotedStr(tk[i].DBName) +
                                       ", " +
                                       T11.QuotedStr("") +
                                       " ,"
                                       + T11.IIf(true, "-1", "0") +
                                       ","
                                       + T11.IIf(false, "-1", "0") +
                                       ", 1," +
                                       T11.QuotedStr("") +
                                       "," +
                                       T11.QuotedStr("") +
                                       "," +
                                       T11.QuotedStr("") +
                                       "," +
                                       T11.QuotedStr(tk[i].ClockSerial) +
                                       ")";


                            Excute_SQL("", sql);
                        }
                        Config = "ISSerialLimited";
                    }
                  else
                    {
                        // The last source is DeviceDal's full device list for the database; rows
                        // take its DevName and DevSN, and Config stays empty.
                        List<DeviceModel> tk2 = Dal.DeviceDal.GetAllList(dbname);
                        if (tk2.Count > 0)
                        {
                            Excute_SQL("", sql);

                            for (int i = 0; i < tk2.Count; i++)
                            {
                                sql = "Insert Into [Device](" +
                                           "  [ID] " +
                                           ",[DBID]" +
                                           ",[DevName] " +
                                           ",[GroupName] " +
                                           ", [Is_Active] " +
                                            ",[Is_Group] " +
                                           ", [Parent_ID]" +
                                           ",DevIP" +
                                           ",[TimeZone]" +
                                           ",[TransFlag],DevSN)" +
                                           " Values (" +
                                           (i + 1) + " , " +
                                           Emp_Id +
                                           ", " +
                                           T11.QuotedStr(tk2[i].DevName) +
                                           ", " +
                                           T11.QuotedStr("") +
                                           " ,"
                                           + T11.IIf(true, "-1", "0") +
                                           ","
                                           + T11.IIf(false, "-1", "0") +
                                           ", 1," +
                                           T11.QuotedStr("") +
                                           "," +
                                           T11.QuotedStr("") +
                                           "," +
                                           T11.QuotedStr("") +
                                           "," +
                                           T11.QuotedStr(tk2[i].DevSN) +
                                           ")";


                                Excute_SQL("", sql);
                            }
                           

                        }

                    }
                }
            }
            // Remark receives the label of the source used, or "" when the device list or nothing
            // matched, replacing whatever text was there.
            string sql2 = "Update [DBList]  Set    [Remark]=" + T11.QuotedStr(Config) +
                    " where  DBID=" + T11.currAsStrF(Emp_Id);
            Excute_SQL("", sql2);



        }
       /// <summary>
       /// Returns the DBList record of the database a device serial belongs to. Licensed and client
       /// modes look in the database named by the INI file, or the one found through the catalogue
       /// when the INI has no name; server mode reads the catalogue Device and DBList tables
       /// directly and, for a serial found nowhere, tries to attach it to the default database
       /// before logging it as unknown. The fallback record has an empty DBName and DBID 0.
       /// </summary>
       public static DBData GetDevSerialDBRec(string DevSerial, string commands)
        {
            DBData dbX = new DBData() {DBName="", DBID=0};
            // A null serial is treated as empty so the Trim and ToUpper calls below have a value.
            if (DevSerial == null) DevSerial = "";

              if (CommonClass.serverRec.ISSerialLimited || CommonClass.serverRec.ISKeyAccess)

            {
                string dbnamen = "";
                // Only dbnamen is used from this call: the INI DBName reduced to a file name
                // without extension.
                string relayconn = GetConnectionStringFromDefaultINI(ref dbnamen);


                if (dbnamen == "")
                    GetdDirectSerialDBNameLimited(DevSerial, ref dbnamen);
                // The serial is matched trimmed and case-insensitively against the active serial
                // list, and the matching record's DBName, which GetSerialLimited set to the
                // trimmed dbnamen, is resolved through GetDBRec.
                return GetDBRec(GetSerialLimited(dbnamen).Find(
                    delegate (TClock_record t) { return t.ClockSerial.ToUpper().Trim() == DevSerial.ToUpper().Trim(); }).DBName);
            }
            else if (CommonClass.serverRec.ISClockLimited)
            {
                string dbnamen = "";
                string relayconn = GetConnectionStringFromDefaultINI(ref dbnamen);

                if (dbnamen == "")
                    GetdDirectSerialDBNameLimited(DevSerial, ref dbnamen);

                // Clock-limited licences match the same way against the serials in the Clocks
                // table.
                return GetDBRec(GetClockLimited(dbnamen).Find(
                 delegate (TClock_record t) { return t.ClockSerial.ToUpper().Trim() == DevSerial.ToUpper().Trim(); }).DBName);
            }
            else
            if (!CommonClass.gConnRec.Iservermode)
            {
                // In client mode the serial is not checked against any list; the configured or
                // looked-up database name is returned directly.
                string dbnamen = "";
                string relayconn = GetConnectionStringFromDefaultINI(ref dbnamen);

                if (dbnamen == "")
                    GetdDirectSerialDBNameLimited(DevSerial, ref dbnamen);

                return GetDBRec(dbnamen);
            }
            else
            {
                // Server mode: every catalogue Device row with this DevSN is tried in turn, and
                // the first whose DBID exists in DBList wins.
                DataTable oRecordVtYear2 = OpenRecordSetOLE(getServerDBConnection(),
                        "Select * from Device where DevSN= " + T11.QuotedStr(DevSerial.Trim()));
                if (oRecordVtYear2.Rows.Count > 0)//if found in current connection
                {

                    foreach (DataRow row in oRecordVtYear2.Rows)
                    {
                        int dbid = T11.AsIntegerF(row["DBID"]);
                        DataTable oRecordVtYear = OpenRecordSetOLE(getServerDBConnection(), "Select * from DBList where DBID=" + T11.IntAsStrF(dbid.ToString()));
                        if (oRecordVtYear.Rows.Count > 0)

                        {
                            foreach (DataRow oRecord in oRecordVtYear.Rows)
                            {
                                // The record is built straight from the DBList row, so dbtype is
                                // not set and connectionstring is the stored text, unlike records
                                // from GetDBRec.
                                DBData dbx = new DBData();
                                dbx.DBID = T11.AsIntegerF(oRecord["DBID"]);
                                dbx.Company = T11.AsstringF(oRecord["Company"]);
                                dbx.Remark = T11.AsstringF(oRecord["Remark"]);
                                dbx.DBName = T11.AsstringF(oRecord["DBName"]);
                                dbx.SQL_ServerName = T11.AsstringF(oRecord["SQL_ServerName"]);
                                dbx.SQL_DBNAme = T11.AsstringF(oRecord["SQL_DBNAme"]);
                                dbx.ISAccess = T11.AsBooleanF(oRecord["ISAccess"]);
                                dbx.Access_DBPath = T11.AsstringF(oRecord["Access_DBPath"]);
                                dbx.ISWindowsAuthentication = T11.AsBooleanF(oRecord["ISWindowsAuthentication"]);
                                dbx.ISSQLServerAuthentication = T11.AsBooleanF(oRecord["ISSQLServerAuthentication"]);
                                dbx.SQL_UserID = T11.AsstringF(oRecord["SQL_UserID"]);
                                dbx.SQL_Password = T11.AsstringF(oRecord["SQL_Password"]);
                                dbx.connectionstring = T11.AsstringF(oRecord["connectionstring"]);
                                dbx.group_Id = T11.AsIntegerF(oRecord["group_Id"]);
                                dbx.ISActive = T11.AsBooleanF(oRecord["ISActive"]);
                                dbx.ISActive = T11.AsBooleanF(oRecord["IsStandAloneMode"]);
                                return dbx;
                            }

                        }
                        System.Windows.Forms.Application.DoEvents();
                    }//  next row
                }
     
   
                // No usable catalogue row: the direct DBID lookup is tried, and a result of "" or
                // "0" counts as not found.
                string dbnamex = "";
                GetdDirectSerialDBNameLimited(DevSerial, ref dbnamex);
                if (dbnamex == null) dbnamex = ""; 
                if (dbnamex != "" && dbnamex != "0")
               return GetDBRec(dbnamex);
                else
                    if (SqliteHelper2.AddUnkonowSerialToDefaultDB(DevSerial, commands))
                {
                    // The serial was added to the default database, so that database's record is
                    // returned.
                    return GetDBRec(GetDefaultDBSelectedName());
                }
                else
                {
                    // Neither lookup nor the default database took the serial, so it is logged in
                    // UnkownDevices and the empty fallback record below is returned.
                    AddUnkonowSerial(DevSerial, commands);
                }



            }

            // Fallback record with empty DBName and DBID 0, which GetCurrentDBName and
            // GetClLeintDBName pass on as an empty name.
            return dbX;

        }

        /// <summary>
        /// Creates the SQLite file and schema for dbname when the file is missing, logging rather
        /// than throwing on error. The path is ConnString's result minus its "Data Source=" prefix,
        /// so "Data Source=pushdbPay.db" gives "pushdbPay.db"; in full mode this call also updates
        /// the static connString through ConnString.
        /// </summary>
        public static void checkIfDBSQLExist(string dbname)
        {
            string fullfilename = ConnString(dbname).Substring("Data Source=".Length);
            if (!File.Exists(fullfilename))
            {
                try
                {
                    openDataBase(dbname);

                }
                catch (Exception ex) { CommonClass.T11.AddToLog(ex.Message, 0); }

            }
        }

        /// <summary>
        /// Opens a new connection to the catalogue file with the shared Access password. If opening
        /// fails the error is logged and the closed connection is still returned, so callers meet
        /// the failure only when they use it.
        /// </summary>
        public static OleDbConnection getServerDBConnection()
        {
            string ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;data source=" + ServerDBPath + serverDBname + ";Jet OLEDB:Database Password=" + CommonClass.AccessPassword + ";";
            OleDbConnection conn = new OleDbConnection(ConnectionString);
            try { conn.Open(); }
            catch (Exception ex) { CommonClass.T11.AddToLog(ex.Message.ToString(), 0); }
            return conn;
        }
        /// <summary>
        /// Creates the device-side tables (logs, users, templates, doors, schedules and more) in
        /// dbname's database, one statement per Excute_SQL call. A statement that fails, such as
        /// creating a table that already exists, is logged by the runner and the next one still
        /// runs; the method then returns true.
        /// </summary>
        public static bool createserverDBOnlyADMSTables(string dbname)
        {
            String sqlstr = "";

            // Column types follow Access DDL (bit, Text, SmallInt, Money); checkServerDBExist
            // calls this with an empty name, which targets the catalogue.
            sqlstr = " Create table AccessLevel "
                + " ( "

                + " ID Integer  NOT NULL "
                + ",TimeZoneID Integer "
                + ",Name  varchar   (50)"
                + ",DoorID Integer "
                + ", PRIMARY KEY (ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table AccType "
                + " ( "

                + " ID Integer  NOT NULL "
                + ",EventCode Integer "
                + ",Event  Text "
                + ", PRIMARY KEY (ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table ACess_GRoup "
                + " ( "

                + " ACSGRUID Integer  NOT NULL "
                + ",Access_group_Name  varchar   (48)"
                + ",DSCR  Text "
                + ",DEL  bit    NOT NULL "
                + ",Access_Level_List  Text "
                + ",User_groups_List  Text "
                + ",Users_List  Text "
                + ", PRIMARY KEY (ACSGRUID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table ACess_GRoup_LevelList "
                + " ( "

                + " ACSGRUID Integer  NOT NULL "
                + ",User_groups_Id Integer "
                + ", PRIMARY KEY (ACSGRUID,User_groups_Id)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table ACess_GRoup_UserGroupList "
                + " ( "

                + " ACSGRUID Integer  NOT NULL "
                + ",Access_Level_ID Integer "
                + ", PRIMARY KEY (ACSGRUID,Access_Level_ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table ACess_GRoup_UsersList "
                + " ( "

                + " ACSGRUID Integer  NOT NULL "
                + ",User_Group__Id Integer "
                + ", PRIMARY KEY (ACSGRUID,User_Group__Id)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table ACess_Level "
                + " ( "

                + " Access_Level_ID Integer  NOT NULL "
                + ",Access_Level_Name  varchar   (48)"
                + ",DSCR  Text "
                + ",DEL  bit    NOT NULL "
                + ",Door_IDs  Text "
                + ",Schedule_IDs  Text "
                + ", PRIMARY KEY (Access_Level_ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table ACess_Level_Details "
                + " ( "

                + " Access_Level_ID Integer  NOT NULL "
                + ",Door_ID Integer "
                + ",Schedule_ID Integer "
                + ", PRIMARY KEY (Access_Level_ID,Door_ID,Schedule_ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table ACess_UsersList "
                + " ( "

                + " ACSGRUID Integer  NOT NULL "
                + ",User_Id Integer "
                + ", PRIMARY KEY (ACSGRUID,User_Id)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table AttLog "
                + " ( "

                + " ID Integer "
                + ",PIN  varchar   (50)"
                + ",AttTime datetime "
                + ",Status  varchar   (10)"
                + ",Verify  varchar   (10)"
                + ",WorkCode  varchar   (50)"
                + ",Reserved1  varchar   (50)"
                + ",Reserved2  varchar   (50)"
                + ",DeviceID  varchar   (50)"
                + ",Temprature  varchar   (10)"
                + ",MaskFlag Integer "
                + ",CardNo  varchar   (50)"
                + ",EventAddr Integer "
                + ",Event Integer "
                + ",InOutStatus Integer "
                + ",DevIndex Integer "
                + ",VerifyType Integer "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table Clock_Config "
                + " ( "

                + " Config_ID SmallInt  NOT NULL "
                + ",Config_Name  varchar   (50)"
                + ",Settings  Text "
                + ", PRIMARY KEY (Config_ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table Clock_Types "
                + " ( "

                + " Type_ID SmallInt  NOT NULL "
                + ",Type_Name  varchar   (50)"
                + ", PRIMARY KEY (Type_ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            // GetClockLimited reads Clock_ID, Clock_Name and Clock_Serial from this table.
            sqlstr = " Create table Clocks "
                + " ( "

                + " Clock_ID SmallInt "
                + ",Terminal_ID  varchar   (10)"
                + ",Clock_Name  varchar   (50)"
                + ",Clock_Type SmallInt "
                + ",Connection_Type SmallInt "
                + ",Config_ID SmallInt "
                + ",Settings  Text "
                + ",Autopoll  bit    NOT NULL  Default  0 "
                + ",Terminal_Type SmallInt "
                + ",Parent_ID SmallInt "
                + ",parent_device_id SmallInt "
                + ",Clock_Serial  varchar   (200)"
                + ", PRIMARY KEY (Clock_ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            // On the catalogue this CREATE fails because createserverDBTables has already made
            // Device, and only the error is logged; checkServerDBExist adds the missing columns
            // afterwards.
            sqlstr = " Create table Device "
                + " ( "

                + " ID Integer "
                + ",DevSN  varchar   (50)"
                + ",DevName  varchar   (50)"
                + ",ATTLOGStamp  varchar   (50)"
                + ",OPERLOGStamp  varchar   (50)"
                + ",ATTPHOTOStamp  varchar   (50)"
                + ",ErrorDelay  varchar   (50)"
                + ",Delay  varchar   (50)"
                + ",TransFlag  varchar   (100)"
                + ",Realtime  varchar   (1)"
                + ",TransInterval  varchar   (10)"
                + ",TransTimes  varchar   (60)"
                + ",[Encrypt]  varchar   (1)"
                + ",LastRequestTime datetime "
                + ",DevIP  varchar   (50)"
                + ",DevMac  varchar   (50)"
                + ",DevFPVersion  varchar   (50)"
                + ",DevFirmwareVersion  varchar   (50)"
                + ",UserCount Integer "
                + ",AttCount Integer "
                + ",FpCount Integer "
                + ",TimeZone  varchar   (50)"
                + ",Timeout Integer "
                + ",SyncTime Integer "
                + ",VendorName  varchar   (50)"
                + ",MaxPackageSize Integer "
                + ",PushVersion  Text "
                + ",SessionID  Text "
                + ",DeviceType  Text "
                + ",AccSupportFunList  Text "
                + ",MachineType  Text "
                + ",RegistryCode  Text "
                + ",Stamp  Text "
                + ",FirmVer  varchar   (50)"
                + ",AccCount Integer "
                + ",DateFmtFunOn Integer "
                + ",IRTempDetectionFunOn  varchar   (1)"
                + ",MaskDetectionFunOn  varchar   (1)"
                + ",UserPicURLFunOn  varchar   (1) Default  '0' "
                + ",MultiBioDataSupport  varchar   (50)"
                + ",MultiBioPhotoSupport  varchar   (50)"
                + ",MultiBioVersion  varchar   (100)"
                + ",MultiBioCount  varchar   (100)"
                + ",MaxMultiBioDataCount  varchar   (100)"
                + ",MaxMultiBioPhotoCount  varchar   (100)"
                + ",TransTables  varchar   (100)"
                + ",TerminalID Integer "
                + ");";
            Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table DeviceCmds "
                + " ( "

                + " ID Integer "
                + ",DevSN  varchar   (50)"
                + ",Content  Text "
                + ",CommitTime datetime "
                + ",TransTime datetime "
                + ",ResponseTime datetime "
                + ",ReturnValue  Text "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table Door "
                + " ( "

                + " Door_id Integer  NOT NULL "
                + ",Door_name  varchar   (255)"
                + ",status_code  varchar   (10)"
                + ",createdAt datetime "
                + ",updatedAt datetime "
                + ",Parent_Id Integer "
                + ",entry_device_id  varchar   (255)"
                + ",exit_device_id  varchar   (255)"
                + ",relay_device_id  varchar   (255)"
                + ",relay_port  varchar   (255)"
                + ",sensor_device_id  varchar   (255)"
                + ",sensor_port  varchar   (255)"
                + ",sensor_Switch_type  varchar   (255)"
                + ",Exit_button_device_id  varchar   (255)"
                + ",exit_button_port  varchar   (255)"
                + ",exit_button_Switch_type  varchar   (255)"
                + ",Act_on_Lock_Door SmallInt "
                + ",Act_on_UnLock_Door SmallInt "
                + ",Door_be_locked_After_auto_Locktimeout  bit    NOT NULL "
                + ",Dual_Auth_Device_Mode SmallInt  Default  0 "
                + ",scheduleid_for_dualauthentication SmallInt "
                + ",timeout_dualauthentication SmallInt "
                + ",Approver_dualauthentication Integer "
                + ",accessgroups_approval_dualauthentication  varchar   (255)"
                + ",door_AlarmFlag SmallInt "
                + ",valid_DoorFlag SmallInt "
                + ",door_autoLock_Timeout SmallInt "
                + ",door_heldOpen_Timeout SmallInt "
                + ",locked  bit    NOT NULL "
                + ", PRIMARY KEY (Door_id)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            // Indexes are created one per call, so a failure on one does not skip the others.
            sqlstr = " Create  index Doordoordoor_ibfk_1 On Door (Parent_Id) ;"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create index Doordoordoor_ibfk_2 On Door (entry_device_id) ;"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create  index Doordoordoor_ibfk_3 On Door (exit_device_id) ;"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create index Doordoordoor_ibfk_4 On Door (relay_device_id) ;"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create  index Doordoordoor_ibfk_5 On Door (sensor_device_id) ;"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create index Doordoordoor_ibfk_6 On Door (Exit_button_device_id) ;"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table doorgroup ( Door_Group_id Integer  NOT NULL , Group_name  varchar   (255) NOT NULL , Group_depth Integer , createdAt datetime , updatedAt datetime , Parent_Id Integer , PRIMARY KEY (Door_Group_id)  ); "; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create  index doorgroupdoorgroupdoorgroup_idx_1 On doorgroup (Parent_Id) ;"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create index doorgroupdoorgroupdoorgroup_idx_2 On doorgroup (Group_name) ;"; Excute_SQL(dbname, sqlstr);
            sqlstr = "Create table ErrorLog " +
       "( " +
 
   "ID Integer  NOT NULL " +
   ", ErrCode  varchar(100) NOT NULL " +
   ", ErrMsg  Text " +
   ", DataOrigin  varchar(50)" +
   ", CmdId  varchar(100)" +
   ", Additional  Text " +
   ", DeviceID  varchar(50)" +
   ", PRIMARY KEY(ID)" +
   "); "; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table Face "
                + " ( "

                + " ID Integer "
                + ",[PIN]  varchar   (50)"
                + ",[FID]  varchar   (2)"
                + ",[size] Integer "
                + ",[Valid]  varchar   (1)"
                + ",TmpStr  Text "
                + ",[Version]  varchar   (10)"
                + ",Reserved Integer "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = "Create table FPVer10" +
                "(" +
                                " ID Integer" +
                                ", PIN  varchar(50)" +
                                ", FID  varchar(2)" +
                                ",[size] Integer" +
                                ", Valid  varchar(1)" +
                                ", TmpStr  Text" +
                                ", Version  varchar(10)" +
                                ", Reserved Integer" +
                                "); "; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table FPVer9 "
                + " ( "

                + " ID Integer "
                + ",PIN  varchar   (50)"
                + ",FID  varchar   (2)"
                + ",[size] Integer "
                + ",Valid  varchar   (1)"
                + ",TmpStr  Text "
                + ",Version  varchar   (10)"
                + ",Reserved Integer "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = "Create table HolidayPush" +
                "(" +
                " ID Integer  NOT NULL" +
                ", Name  varchar(50)" +
                ", StartDay  varchar(50)" +
                ", EndDay  varchar(50)" +
                ",[type]Integer" +
                ", Loop Integer" +
                ", PRIMARY KEY(ID)" +
                "); "; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table [log] "
                + " ( "

                + " [id] Integer "
                + ",[dateTime] Integer "
                + ",deviceID Integer "
                + ",[code] Integer "
                + ",[msg]  Text "
                + ", PRIMARY KEY ([id])  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table MUserBackup "
                + " ( "

                + " F_Emp_Id  varchar   (20)"
                + ",Prog_Emp_Id Integer "
                + ",EmpName  varchar   (100)"
                + ",EmpPassword  varchar   (50)"
                + ",EmpEnabled  bit    NOT NULL  Default  0 "
                + ",EmpPrivilege Integer "
                + ",idwFingerIndex Integer "
                + ",iflag Integer "
                + ",sTmpData  Text "
                + ",sFaceeData  Text "
                + ",dwFaceIndex Integer "
                + ",CardNumber  varchar   (30)"
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table OpLog "
                + " ( "

                + " ID Integer "
                + ",[Operator]  varchar   (50)"
                + ",OpTime datetime "
                + ",OpType  varchar   (10)"
                + ",[User]  varchar   (50)"
                + ",Obj1  varchar   (50)"
                + ",Obj2  varchar   (50)"
                + ",Obj3  varchar   (50)"
                + ",Obj4  varchar   (50)"
                + ",DeviceID  varchar   (50)"
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table RealtimeLog "
                + " ( "

                + " ID Integer  NOT NULL "
                + ",DevSN  varchar   (50)"
                + ",[Time] datetime "
                + ",Pin  varchar   (50)"
                + ",CardNo  varchar   (50)"
                + ",EventAddr Integer "
                + ",Event Integer "
                + ",InOutStatus Integer "
                + ",VerifyType Integer "
                + ",DevIndex Integer "
                + ",MaskFlag Integer "
                + ",Temperature  varchar   (50)"
                + ", PRIMARY KEY (ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table Schedules "
                + " ( "

                + " Schedule_ID Integer  NOT NULL "
                + ",NM  varchar   (48)"
                + ",DSCR  Text "
                + ",ISDaily  bit    NOT NULL  Default  0 "
                + ",DYSOFITER Integer "
                + ",ISweekly  bit    NOT NULL  Default  1 "
                + ",STartDate Integer "
                + ",EndDate Integer "
                + ",DEL  bit    NOT NULL  Default  0 "
                + ",UseHoliday_id  bit    NOT NULL "
                + ",HolidaySchedules  Text "
                + ", PRIMARY KEY (Schedule_ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table Schedules_details "
                + " ( "

                + " Schedule_ID Integer  NOT NULL "
                + ",Day_Id Integer "
                + ",Start_Time1 Integer "
                + ",Start_Time2 Integer "
                + ",Start_Time3 Integer "
                + ",Start_Time4 Integer "
                + ",Start_Time5 Integer "
                + ",End_Time1 Integer "
                + ",End_Time2 Integer "
                + ",End_Time3 Integer "
                + ",End_Time4 Integer "
                + ",End_Time5 Integer "
                + ",IsHoliday  bit    NOT NULL  Default  0 "
                + ",UseHoliday  bit    NOT NULL  Default  0 "
                + ",holidayList  varchar   (250)"
                + ", PRIMARY KEY (Schedule_ID,Day_Id)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table Schedules_Holidays_details "
                + " ( "

                + " Schedule_ID Integer  NOT NULL "
                + ",Day_Id Integer "
                + ",Start_Time1 Integer "
                + ",Start_Time2 Integer "
                + ",Start_Time3 Integer "
                + ",Start_Time4 Integer "
                + ",Start_Time5 Integer "
                + ",End_Time1 Integer "
                + ",End_Time2 Integer "
                + ",End_Time3 Integer "
                + ",End_Time4 Integer "
                + ",End_Time5 Integer "
                + ",Holiday_Id Integer "
                + ", PRIMARY KEY (Schedule_ID,Day_Id,Holiday_Id)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table SMS "
                + " ( "

                + " ID Integer "
                + ",SMSId Integer "
                + ",[type]Integer "
                + ",ValidTime Integer "
                + ",BeginTime datetime "
                + ",UserID  varchar   (50)"
                + ",Content  Text "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table States "
                + " ( "

                + " state_ID Integer "
                + ",State_name  varchar   (255)"
                + ", PRIMARY KEY (state_ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table Status "
                + " ( "

                + " status_ID Integer "
                + ",Status_name  varchar   (255)"
                + ", PRIMARY KEY (status_ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table TimeZone "
                + " ( "

                + " ID Integer  NOT NULL "
                + ",Name  varchar   (50)"
                + ",day1s1  varchar   (5) Default  NULL "
                + ",day1e1  varchar   (5) Default  NULL "
                + ",day1s2  varchar   (5) Default  NULL "
                + ",day1e2  varchar   (5) Default  NULL "
                + ",day1s3  varchar   (5) Default  NULL "
                + ",day1e3  varchar   (5) Default  NULL "
                + ",day2s1  varchar   (5) Default  NULL "
                + ",day2e1  varchar   (5) Default  NULL "
                + ",day2s2  varchar   (5) Default  NULL "
                + ",day2e2  varchar   (5) Default  NULL "
                + ",day2s3  varchar   (5) Default  NULL "
                + ",day2e3  varchar   (5) Default  NULL "
                + ",day3s1  varchar   (5) Default  NULL "
                + ",day3e1  varchar   (5) Default  NULL "
                + ",day3s2  varchar   (5) Default  NULL "
                + ",day3e2  varchar   (5) Default  NULL "
                + ",day3s3  varchar   (5) Default  NULL "
                + ",day3e3  varchar   (5) Default  NULL "
                + ",day4s1  varchar   (5) Default  NULL "
                + ",day4e1  varchar   (5) Default  NULL "
                + ",day4s2  varchar   (5) Default  NULL "
                + ",day4e2  varchar   (5) Default  NULL "
                + ",day4s3  varchar   (5) Default  NULL "
                + ",day4e3  varchar   (5) Default  NULL "
                + ",day5s1  varchar   (5) Default  NULL "
                + ",day5e1  varchar   (5) Default  NULL "
                + ",day5s2  varchar   (5) Default  NULL "
                + ",day5e2  varchar   (5) Default  NULL "
                + ",day5s3  varchar   (5) Default  NULL "
                + ",day5e3  varchar   (5) Default  NULL "
                + ",day6s1  varchar   (5) Default  NULL "
                + ",day6e1  varchar   (5) Default  NULL "
                + ",day6s2  varchar   (5) Default  NULL "
                + ",day6e2  varchar   (5) Default  NULL "
                + ",day6s3  varchar   (5) Default  NULL "
                + ",day6e3  varchar   (5) Default  NULL "
                + ",day7s1  varchar   (5) Default  NULL "
                + ",day7e1  varchar   (5) Default  NULL "
                + ",day7s2  varchar   (5) Default  NULL "
                + ",day7e2  varchar   (5) Default  NULL "
                + ",day7s3  varchar   (5) Default  NULL "
                + ",day7e3  varchar   (5) Default  NULL "
                + ",holiday1s1  varchar   (5) Default  NULL "
                + ",holiday1e1  varchar   (5) Default  NULL "
                + ",holiday1s2  varchar   (5) Default  NULL "
                + ",holiday1e2  varchar   (5) Default  NULL "
                + ",holiday1s3  varchar   (5) Default  NULL "
                + ",holiday1e3  varchar   (5) Default  NULL "
                + ",holiday2s1  varchar   (5) Default  NULL "
                + ",holiday2e1  varchar   (5) Default  NULL "
                + ",holiday2s2  varchar   (5) Default  NULL "
                + ",holiday2e2  varchar   (5) Default  NULL "
                + ",holiday2s3  varchar   (5) Default  NULL "
                + ",holiday2e3  varchar   (5) Default  NULL "
                + ",holiday3s1  varchar   (5) Default  NULL "
                + ",holiday3e1  varchar   (5) Default  NULL "
                + ",holiday3s2  varchar   (5) Default  NULL "
                + ",holiday3e2  varchar   (5) Default  NULL "
                + ",holiday3s3  varchar   (5) Default  NULL "
                + ",holiday3e3  varchar   (5) Default  NULL "
                + ", PRIMARY KEY (ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table TmpBioData "
                + " ( "

                + " ID Integer  NOT NULL "
                + ",Pin  varchar   (50)"
                + ",[No]  varchar   (2) Default  '0' "
                + ",[Index]  varchar   (2)"
                + ",Valid  varchar   (1) Default  '1' "
                + ",Duress  varchar   (1) Default  '0' "
                + ",[type] varchar   (2)"
                + ",MajorVer  varchar   (20)"
                + ",MinorVer  varchar   (20)"
                + ",[Format]  varchar   (20)"
                + ",Tmp  Text "
                + ", PRIMARY KEY (ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table TmpBioPhoto "
                + " ( "

                + " ID Integer  NOT NULL "
                + ",Pin  varchar   (50)"
                + ",FileName  varchar   (100)"
                + ",[type] varchar   (20)"
                + ",[size] Integer  Default  0 "
                + ",Content  Text "
                + ", PRIMARY KEY (ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table TmpFace "
                + " ( "

                + " ID Integer  NOT NULL "
                + ",Pin  varchar   (50)"
                + ",Fid  varchar   (2) Default  '0' "
                + ",[size] Integer  Default  0 "
                + ",Valid  varchar   (1) Default  '1' "
                + ",Tmp  Text "
                + ",Ver  varchar   (20)"
                + ", PRIMARY KEY (ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table TmpFP "
                + " ( "

                + " ID Integer  NOT NULL "
                + ",Pin  varchar   (50)"
                + ",Fid  varchar   (2) Default  '0' "
                + ",[size] Integer  Default  0 "
                + ",Valid  varchar   (1) Default  '1' "
                + ",Tmp  Text "
                + ",MajorVer  varchar   (20)"
                + ",MinorVer  varchar   (20)"
                + ",Duress  varchar   (1) Default  '0' "
                + ", PRIMARY KEY (ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table TmpFvein "
                + " ( "

                + " ID Integer  NOT NULL "
                + ",Pin  varchar   (50)"
                + ",Fid  varchar   (2) Default  '0' "
                + ",[Index]  varchar   (2) Default  '0' "
                + ",[size] Integer  Default  0 "
                + ",Valid  varchar   (1) Default  '1' "
                + ",Tmp  Text "
                + ",Ver  varchar   (20)"
                + ",Duress  varchar   (1) Default  '0' "
                + ", PRIMARY KEY (ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table TmpUserPic "
                + " ( "

                + " ID Integer  NOT NULL "
                + ",Pin   varchar   (50)"
                + ",FileName  varchar   (100)"
                + ",[size] Integer  Default  0 "
                + ",Content  Text "
                + ", PRIMARY KEY (ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table [User] "
                + " ( "

                + " id  varchar   (32) NOT NULL "
                + ",formatVersion Integer "
                + ",flag Integer "
                + ",version Integer "
                + ",fingerChecksum Integer "
                + ",faceChecksum Integer "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table UserAccessGroup "
                + " ( "

                + " userID  varchar   (32)"
                + ",accessGroupId Integer "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table UserInfo "
                + " ( "

                + " ID Integer "
                + ",DevSN  varchar   (50)"
                + ",PIN  varchar   (50)"
                + ",UserName  varchar   (50)"
                + ",Passwd  varchar   (20)"
                + ",IDCard  varchar   (50)"
                + ",Grp  varchar   (50)"
                + ",TZ  varchar   (50)"
                + ",Pri  varchar   (2)"
                + ",StartTime  varchar   (50)"
                + ",EndTime  varchar   (50)"
                + ",Disable Integer "
                + ",Verify Integer "
                + ",AccessLevelID Integer "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table VerifyType "
                + " ( "

                + " ID Integer  NOT NULL "
                + ",TypeCode Integer "
                + ",[type] Text "
                + ", PRIMARY KEY (ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table Workcode "
                + " ( "

                + " ID Integer "
                + ",workcode  varchar   (4) NOT NULL "
                + ",workname  varchar   (50)"
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table ZKAttlog "
                + " ( "

                + " LogDate Integer "
                + ",logtime Integer "
                + ",DeviceID  varchar   (254)"
                + ",EnrollNumber  varchar   (254)"
                + ",Status  varchar   (254)"
                + ",VerifyMode  varchar   (254)"
                + ",WorkCode  varchar   (254)"
                + ",AttTime  varchar   (254)"
                + ",Temprature  varchar   (10)"
                + ",Log_Date Integer "
                + ",Log_time Integer "
                + ",Log_Datestr  varchar   (254)"
                + ",logt_imestr  varchar   (254)"
                + ",EnrollNumberi Integer "
                + ",Tempratured  Money  "
                + ",MaskFlag Integer "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table ZKAttPhoto "
                + " ( "

                + " LogDate Integer "
                + ",logtime Integer "
                + ",PhotoPinTemp_Photo_NAme  varchar   (254)"
                + ",PhotoSizeTemp  varchar   (254)"
                + ",PhotoCmdTemp_Photo_Type  Text "
                + ");"; Excute_SQL(dbname, sqlstr);
            // GetSerialLimited and checDBExistValidLiscence read DeviceId, DeviceName,
            // DeviceSerial, Clock_Serial and Active from this table.
            sqlstr = " Create table ZKDeviceSerials "
                + " ( "

                + " DeviceId  varchar   (50)"
                + ",DeviceName  varchar   (200)"
                + ",DeviceSerial  varchar   (200)"
                + ",CheckValue  Text "
                + ",Active SmallInt "
                + ",AppKey  varchar   (200)"
                + ",AppSerial  varchar   (200)"
                + ",Clock_Serial  varchar   (200)"
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table ZKDeviceSerialsLogs "
                + " ( "

                + " DeviceSerial  varchar   (200)"
                + ",DeviceId  varchar   (50)"
                + ",DeviceIP  varchar   (200)"
                + ",DevicePort  varchar   (200)"
                + ",ConnectionDate Integer "
                + ",ConnectionTime Integer "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table ZKEnrollFP "
                + " ( "

                + " LogDate Integer "
                + ",logtime Integer "
                + ",User_IDEnrollFingerPrintID  varchar   (254)"
                + ",EnrollFingerPrintNum1_FP_ID  varchar   (254)"
                + ",EnrollFingerPrintNum2_FP_Size  varchar   (254)"
                + ",EnrollFingerPrintNum3_FP_Valid  varchar   (254)"
                + ",EnrollFingerPrintNum4_FP_Template  Text "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table ZKLastActive "
                + " ( "

                + " LogDate Integer "
                + ",logtime Integer "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table ZKOperationLog "
                + " ( "

                + " LogDate Integer "
                + ",logtime Integer "
                + ",OpType  varchar   (254)"
                + ",AdminID  varchar   (254)"
                + ",OpTime  varchar   (254)"
                + ",Option1  varchar   (254)"
                + ",Option2  varchar   (254)"
                + ",Option3  varchar   (254)"
                + ",Option4  varchar   (254)"
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table ZKUsInfolog "
                + " ( "

                + " LogDate Integer "
                + ",logtime Integer "
                + ",User_IDUserInfoID  varchar   (254)"
                + ",UserInfoNum1_Name  varchar   (254)"
                + ",UserInfoNum2_Privilege  varchar   (254)"
                + ",UserInfoNum3_Password  varchar   (254)"
                + ",UserInfoNum4_Card  varchar   (254)"
                + ",UserInfoNum5_Group  varchar   (254)"
                + ",UserInfoNum6_TimeZone  Text "
                + ");"; Excute_SQL(dbname, sqlstr);
            sqlstr = " Create table BIODATA "
                + " ( "

                + " [ID] Integer "
                + ",[PIN]  varchar   (50)"
                + ",[No]  varchar   (2)"
                + ",[Index]  varchar   (2)"
                + ",[Valid]  varchar   (2)"
                + ",[Duress]  varchar   (2)"
                + ",[Type]  varchar   (1)"
                + ",[MajorVer] SmallInt "
                + ",[MinorVer] SmallInt "
                + ",[Format]  varchar   (2)"
                + ",[TmpStr]  Text "
                + ", PRIMARY KEY (ID)  "
                + ");"; Excute_SQL(dbname, sqlstr);
            return true;
        }
        /// <summary>
        /// Creates DBList, Device and UnkownDevices in the catalogue when a "select *" probe fails,
        /// then adds the DBList columns older catalogues lack. Every statement goes through
        /// Excute_SQLOLE with the same connection object, which that method closes after each call
        /// and reopens on the next one.
        /// </summary>
        public static bool createserverDBTables(bool AlterOnly = false)
        {
            OleDbConnection conn = getServerDBConnection();
            string sqlstr = "";

            // A missing table makes the probe return false; an existing table, even an empty one,
            // returns true.
            if (!CheckIfTableFieldsExist("", "DBList", @"*", ""))
            {

                // A new DBList already has PortNo, DriverName, ConnectionType and ConnectionTypei,
                // so the upgrade probes below find them and run nothing.
                sqlstr = " CREATE TABLE  [DBList] ("
                                    + "      [DBID] integer ,"
                                    + "      [Company] text,"
                                    + "      [Remark] text,  "
                                     + "      [DBName] varchar(50),"
                                     + "      [ISAccess] bit default 0,"
                                    + "      [Access_DBPath] text,"
                                    + "     [SQL_ServerName] text,"
                                     + "      [SQL_DBNAme] text,  "
                                    + "      [ISWindowsAuthentication] bit default 0,"
                                    + "      [ISSQLServerAuthentication] bit default 0,"
                                    + "      [SQL_UserID] text,"
                                    + "      [SQL_Password] text,    "
                                     + "      connectionstring text,"
                                     + "       [group_Id] integer ,"
                                    + "      [ISGroup] bit default 0,"
                                     + "       [ISActive] bit default 0,"
                                     + "       [IsStandAloneMode] bit default 0,"
                                     + "       PortNo varchar(10),"
                                     + "       DriverName varchar(254),"
                                     + "       ConnectionType varchar(254),"
                                     + "        ConnectionTypei integer,"
                                    + "      primary key(DBID)) ;";
                Excute_SQLOLE("", conn, sqlstr);
            }
            // Catalogue Device rows are told apart by DBID together with ID, since
            // checkclockSerials numbers IDs from 1 for each database.
            if (!CheckIfTableFieldsExist("", "Device", @"*", ""))
            {

                sqlstr = " CREATE TABLE  [Device] ([DBID] integer,  [ID] integer , [GroupName] varchar(50),   [DevSN] varchar(50), "
                                                                + "[DevName] varchar(50),  [ATTLOGStamp] varchar(50),   [OPERLOGStamp] varchar(50), "
                                                                + "[ATTPHOTOStamp] varchar(50),   [ErrorDelay] varchar(50),  [Delay] varchar(50),   "
                                                                + " [TransFlag] varchar(100),    [Realtime] varchar(1),  [TransInterval] varchar(10),   "
                                                                + " [TransTimes] varchar(60),    [Encrypt] varchar(1),  [LastRequestTime] datetime,   "
                                                                + " [DevIP] varchar(50),    [DevMac] varchar(50),  [DevFPVersion] varchar(50),   "
                                                                + "[DevFirmwareVersion] varchar(50),    [UserCount] integer,  [AttCount] integer,   "
                                                                + " [FpCount] integer,    [TimeZone] varchar(50),    [Timeout] integer,  [SyncTime] integer,   "
                                                                + " [VendorName] varchar(50),   [Parent_ID] integer,   [Is_Group] bit default 0 , [Is_Active] bit default 0   "
                                                                + " );";

                Excute_SQLOLE("", conn, sqlstr);
            }

            // UnkownDevices has the same columns as Device and receives serials that no database
            // claimed.
            if (!CheckIfTableFieldsExist("", "UnkownDevices", @"*", ""))
            {

                sqlstr = " CREATE TABLE  [UnkownDevices] ([DBID] integer,  [ID] integer , [GroupName] varchar(50),   [DevSN] varchar(50), "
                                                                + "[DevName] varchar(50),  [ATTLOGStamp] varchar(50),   [OPERLOGStamp] varchar(50), "
                                                                + "[ATTPHOTOStamp] varchar(50),   [ErrorDelay] varchar(50),  [Delay] varchar(50),   "
                                                                + " [TransFlag] varchar(100),    [Realtime] varchar(1),  [TransInterval] varchar(10),   "
                                                                + " [TransTimes] varchar(60),    [Encrypt] varchar(1),  [LastRequestTime] datetime,   "
                                                                + " [DevIP] varchar(50),    [DevMac] varchar(50),  [DevFPVersion] varchar(50),   "
                                                                + "[DevFirmwareVersion] varchar(50),    [UserCount] integer,  [AttCount] integer,   "
                                                                + " [FpCount] integer,    [TimeZone] varchar(50),    [Timeout] integer,  [SyncTime] integer,   "
                                                                + " [VendorName] varchar(50),   [Parent_ID] integer,   [Is_Group] bit default 0 , [Is_Active] bit default 0   "
                                                                + " );";

                Excute_SQLOLE("", conn, sqlstr);
            }
            // Upgrade steps for catalogues created before these columns existed in the CREATE
            // above; each runs only when its probe fails.
            if (!CheckIfTableFieldsExist("", "DBList", @"PortNo", ""))
            {
                Excute_SQLOLE("", conn, "Alter table DBList  add PortNo varchar(10);");

            }
            if (!CheckIfTableFieldsExist("", "DBList", @"DriverName", ""))
            {
                Excute_SQLOLE("", conn, "Alter table DBList  add DriverName varchar(254); ");

            }
            // Backfill for existing rows: Jet stores true as -1, so rows with ISAccess=-1 become
            // 'Access' and rows with ISAccess=0 become 'SQLServer'.
            if (!CheckIfTableFieldsExist("", "DBList", @"ConnectionType", ""))
            {
                Excute_SQLOLE("", conn, "Alter table DBList  add ConnectionType varchar(254); ");
                Excute_SQLOLE("", conn, "update  DBList  set ConnectionType='Access' where ISAccess=-1; ");
                Excute_SQLOLE("", conn, "update  DBList  set ConnectionType='SQLServer' where (ISAccess=0); ");
            }
            // Numeric twin of ConnectionType: 0 for Access rows and 1 for the rest, which
            // fillServerDBlistData maps to SQL Server.
            if (!CheckIfTableFieldsExist("", "DBList", @"ConnectionTypei", ""))
            {
                Excute_SQLOLE("", conn, "Alter table DBList  add ConnectionTypei integer; ");
                Excute_SQLOLE("", conn, "update  DBList  set ConnectionTypei=0 where ISAccess=-1; ");
                Excute_SQLOLE("", conn, "update  DBList  set ConnectionTypei=1 where ISAccess=0; ");
            }
            return true;
        }
        
        /// <summary>
        /// Reads the configured database from the INI file. dbName receives the DBName setting
        /// reduced to a file name without extension, and the return value is the decrypted strConn,
        /// replaced by a Jet string on the DBName path when the global connection is Access.
        /// </summary>
        public static string GetConnectionStringFromDefaultINI(ref string dbName)
        {
            string relayconn = "";
            try
            {
                // Failures while reading or parsing the name are swallowed, leaving dbName as far
                // as it got.
                dbName = IniFileHelper.ReadValue("DBconnection", "DBName", CommonClass.T11.Defaultinipath, "");
                dbName = Path.GetFileNameWithoutExtension(dbName);
            }
            catch
            {

            }

            relayconn = IniFileHelper.ReadValue("DBconnection", "strConn", CommonClass.T11.Defaultinipath, "");
            relayconn = CommonClass.T11.DecryptStr(relayconn);

            if (CommonClass.gConnRec.ISAccess)
                relayconn = "Provider=Microsoft.Jet.OLEDB.4.0;data source=" + IniFileHelper.ReadValue("DBconnection", "DBName", CommonClass.T11.Defaultinipath, "") + ";Jet OLEDB:Database Password=" + CommonClass.AccessPassword + ";";
            return relayconn;
        }
        /// <summary>
        /// Rewrites the reserved DBList rows from the current settings and then rebuilds device
        /// rows for all databases. Row -2 is rewritten as the group row each time; in full server
        /// mode row -1 describes the INI database under group -2, otherwise row -3 stores the INI
        /// connection string encrypted. Returns true once done.
        /// </summary>
        public static bool FixstanaloneDBINServerDB()
        {
            // The delete comes first so the insert below does not collide with an existing DBID
            // -2.
            SqliteHelper2.Exec_S_Access("Server", "Delete from DBList where DBID=-2");
            // The -2 row has ISGroup -1, so fillServerDBlistData skips it; its DBName is empty and
            // IsStandAloneMode follows fullmode, written as -1 for true and 0 for false.
            string sqlstr = "Insert Into [DBList](" +
                     "  [DBID] " +

                     ",[group_Id] " +
                     ", [ISActive] " +
                     ", [IsStandAloneMode] " +
                     ", [ISWindowsAuthentication] " +
                     ", [Remark] " +
                     ", [SQL_DBNAme] " +
                     ", [SQL_Password] " +
                     ", [SQL_ServerName] " +
                     ", [SQL_UserID] " +
                     ",  [Company] " +
                     ", [ISAccess],[DBName],[ISGroup])" +
                     " Values (" +
                     " -2" + ", " +

                     "0" +
                     ", " +
                     "-1" +
                     ", " +
                    T11.IIf(CommonClass.gConnRec.fullmode, "-1", "0") +
                     ", "
                     + "0" +
                     ", "
                     + T11.QuotedStr("") +
                     ", "
                     + T11.QuotedStr("") +
                     ", "
                     + T11.QuotedStr("") +
                     "," +
                     T11.QuotedStr("") +
                     "," +
                     T11.QuotedStr("") +
                     "," +
                     T11.QuotedStr("StanaloneDBs_قاعدة بيانات مستقله") +
                     "," +
                     "0" +
                      "," +
                     T11.QuotedStr("") +
                     ",-1); ";

            try
            {
                Exec_S_Access("Server", sqlstr);
            }
            catch (Exception) { }
            // Full server mode registers the INI database itself as row -1.
            if (CommonClass.gConnRec.fullmode&&CommonClass.gConnRec.Iservermode)
            {
                // Without key access row -1 is dropped so it can be rebuilt from the INI values
                // below.
                if (CommonClass.serverRec.ISKeyAccess == false && CommonClass.gConnRec.fullmode) Exec_S_Access("Server", "Delete from DBList where DBID=-1");

                string dbname = "";
                 GetConnectionStringFromDefaultINI (ref dbname);




                // IsSQL of 0 means Access; the other INI values are stored encrypted and are
                // decrypted here.
                bool ISAccess = (T11.AsIntegerF(IniFileHelper.ReadValue("DBconnection", "IsSQL", CommonClass.T11.Defaultinipath, "0")) == 0);
                string serverName = CommonClass.T11.DecryptStr(IniFileHelper.ReadValue("DBconnection", "ServerName", CommonClass.T11.Defaultinipath, ""));
                string DBName = CommonClass.T11.DecryptStr(IniFileHelper.ReadValue("DBconnection", "DBName", CommonClass.T11.Defaultinipath, ""));
                string UserName = CommonClass.T11.DecryptStr(IniFileHelper.ReadValue("DBconnection", "UserName", CommonClass.T11.Defaultinipath, ""));
                string UserPass = CommonClass.T11.DecryptStr(IniFileHelper.ReadValue("DBconnection", "UserPass", CommonClass.T11.Defaultinipath, ""));
                // For Access the DBName value is the file path, and its file name without
                // extension becomes the DBList name.
                string Access_DBPath = CommonClass.T11.DecryptStr(IniFileHelper.ReadValue("DBconnection", "DBName", CommonClass.T11.Defaultinipath, ""));
                bool ISWindowsAuthentication = false;
                bool ISSQLServerAuthentication = false;
                string dbname2 = "";
                if (ISAccess)
                {
                    try
                    {
                        dbname2 = Path.GetFileNameWithoutExtension(Access_DBPath);
                    }
                    catch
                    {

                    }
                }
                else
                {
                    dbname2 = DBName;
                }
                // An empty user name selects Windows authentication, and any user name selects a
                // SQL login.
                if (UserName == "") ISWindowsAuthentication = true;
                else
                    ISSQLServerAuthentication = true;
                // The row is written only with enough to connect: a path for Access, or both
                // server and database for SQL Server.
                if ((ISAccess && Access_DBPath != "") || ((!ISAccess) && serverName != "" && DBName != ""))
                {
                    // Skips the insert when the catalogue already has a DBList row with this name,
                    // so repeated startups do not add it twice.
                    if (DCount("", "DBList", "DBName=" + T11.QuotedStr(dbname2)) == 0)
                    {
                        // Values map in order to DBID -1 in group -2, active, standalone, the two
                        // authentication flags, an empty Remark, DBName, UserPass, serverName and
                        // UserName from the INI, an empty Company, ISAccess from IsSQL, ISGroup 0,
                        // connectionstring 0, then the derived name and the Access path.
                        sqlstr = "Insert Into [DBList](" +
                    "  [DBID] " +

                     ",[group_Id] " +
                     ", [ISActive] " +
                     ", [IsStandAloneMode] " +
                     ",[ISWindowsAuthentication] " +
                     ",[ISSQLServerAuthentication], [Remark] " +
                     ", [SQL_DBNAme] " +
                     ", [SQL_Password] " +
                     ", [SQL_ServerName] " +

                     ", [SQL_UserID] " +
                     ",  [Company] " +
                     ", [ISAccess],[ISGroup],connectionstring,[DBName],[Access_DBPath])" +
                    " Values (" +
                    " -1"+"," +
                     "-2" + ", " +

                    T11.IIf(true, "-1", "0") +
                     ",  " +
                     "" +
                     T11.IIf(true, "-1", "0") +
                     ", " +
                     T11.IIf(ISWindowsAuthentication, "-1", "0") +
                     ", " +
                      T11.IIf(ISSQLServerAuthentication, "-1", "0") +
                     ", " +
                    T11.QuotedStr("") +
                     ", "
                     + T11.QuotedStr(DBName) +
                     ", "
                     + T11.QuotedStr(UserPass) +
                     ", "
                     + T11.QuotedStr(serverName) +
                     "," +
                     T11.QuotedStr(UserName) +
                     "," +
                     T11.QuotedStr("") +
                     "," +
                     T11.IIf(ISAccess, "-1", "0") +
                     "," +
                     T11.IIf(false, "-1", "0") +
                      ",0," +
                      T11.QuotedStr(dbname2) +
                     "," + T11.QuotedStr(Access_DBPath) + ");";

                        try
                        {
                            Exec_S_Access("Server", sqlstr);
                        }
                        catch { }
                    }
                }

            }
            else
            {
                // Outside full server mode the INI connection string itself is stored, encrypted,
                // as row -3 under the name read from the INI.
                string dbname = "";
                string relayconn = GetConnectionStringFromDefaultINI (ref dbname);
                // Delete-then-insert keeps a single row -3.
                SqliteHelper2.Exec_S_Access ("Server", "Delete from DBList where DBID=-3");
                // ISAccess is -1 on this row, so fillServerDBlistData marks it Access and
                // GetConnectionString returns the decrypted stored string for it.
                sqlstr = "Insert Into [DBList](" +
                    "  [DBID] " +

                     ",[group_Id] " +
                     ", [ISActive] " +
                     ", [IsStandAloneMode] " +
                     ",[ISWindowsAuthentication] " +
                     ", [Remark] " +
                     ", [SQL_DBNAme] " +
                     ", [SQL_Password] " +
                     ", [SQL_ServerName] " +

                     ", [SQL_UserID] " +
                     ",  [Company] " +
                     ", [ISAccess],[ISGroup],connectionstring,[DBName])" +
                    " Values (" +
                    " -3,"+
                     "-2" + ", " +

                    T11.IIf(true, "-1", "0") +
                     ",  " +
                     "" +
                     T11.IIf(false, "-1", "0") +
                     ",0 ," +

                    T11.QuotedStr("") +
                     ",  " +
                     T11.QuotedStr("") +
                     ",  " +
                     T11.QuotedStr("") +
                     ",  "
                     + T11.QuotedStr("") +
                     ",  "
                     + T11.QuotedStr("") +
                     ",  "
                     + T11.QuotedStr("") +
                     ",  "
                     + T11.IIf(true, "-1", "0") +
                      ", " +
                      T11.IIf(false, "-1", "0") +
                       ", "
                      + T11.QuotedStr(CommonClass.T11.EncryptStr(relayconn)) +
                         ",  "
                    + T11.QuotedStr(dbname) +

                     ");";
                Exec_S_Access("Server", sqlstr);
                AddAccessControlDevices(dbname);
            }
            // Device rows are rebuilt for every database in the cached DBList after the reserved
            // rows are written.
            fixallAccessControlDevices();
            return true;
        }
        /// <summary>
        /// Starts checkServerDBExist on a new thread and returns without waiting, so callers cannot
        /// assume the catalogue exists yet.
        /// </summary>
        public static void checkServerDBExistThread()
        {
            System.Threading.Thread thread1 = new System.Threading.Thread(checkServerDBExist);
            thread1.Start();
            thread1.IsBackground = true;

        }

        /// <summary>
        /// Checks dbname's devices against the licence: too many devices, or under a serial licence
        /// a device whose serial is missing from the active serial list, shows a message box and
        /// returns false. A database with no devices passes at once, before any later check runs.
        /// </summary>
        public static bool checDBExistValidLiscence(string dbname)
        {
            if (CommonClass.serverRec.ISClockLimited)
            {
                DataTable dt1 = DeviceDal.GetAll(dbname, "");
                if (dt1 != null)
                {
                    if (dt1.Rows.Count == 0)
                        return true;
                    int no = dt1.Rows.Count;
                    // Example: with a limit of 5, six device rows fail and exactly five pass.
                    if (no > CommonClass.serverRec.ClockLimitedClockNo)
                    {
                        System.Windows.Forms.MessageBox.Show("No of valid Device exceed liscence valid count (" + CommonClass.serverRec.ClockLimitedClockNo.ToString() + ")");
                        return false;
                    }
                }


            }
            if (CommonClass.serverRec.ISSerialLimited)
            {
                DataTable dt1 = DeviceDal.GetAll(dbname, "");
                if (dt1 != null)
                {
                    if (dt1.Rows.Count == 0)
                        return true;
                    int no = dt1.Rows.Count;
                    if (no > CommonClass.serverRec.SerialLimitedClockNo)
                    {
                        System.Windows.Forms.MessageBox.Show("No of valid Device exceed liscence valid count (" + CommonClass.serverRec.ClockLimitedClockNo.ToString() + ")");
                        return false;
                    }
                    // The membership check below runs only when the serial table could be read; a
                    // null table lets every device through.
                    DataTable dt2 = OpenRecordSet(dbname, "select * from ZKDeviceSerials where  active<>0");
                    if (dt2 != null)
                    {

                        // Each device serial must equal a DeviceSerial value exactly, case and
                        // spacing included, and the first one that does not ends the check.
                        foreach (DataRow dr1 in dt1.Rows)
                        {
                            string devserial = T11.AsstringF(dr1["DevSN"]);
                            bool svared = false;
                            foreach (DataRow dr2 in dt2.Rows)
                            {
                                if (devserial == T11.AsstringF(dr2["DeviceSerial"]))
                                {
                                    svared = true;
                                    break;
                                }
                            }
                            if (!svared)
                            {
                                System.Windows.Forms.MessageBox.Show("This device not allowed  (" + devserial + ")");
                                return false;
                            }
                        }
                    }
                }

            }
            return true;
        }
    
        /// <summary>
        /// Prepares storage at startup: the default SQLite file, the PushDB folder and the
        /// catalogue. A missing catalogue is created with ADOX and then filled with tables,
        /// reserved rows, device-side tables and the extra Device columns; an existing one gets the
        /// table upgrades and a refresh of the reserved rows.
        /// </summary>
        public static void checkServerDBExist()
        {

            

            // In full mode ConnString turns the empty name into pushdb.db, the same file as the
            // default connString.
            SqliteHelper2.checkIfDBSQLExist("");
            string  serverdbname = "";
            if (!CommonClass.serverRec.IsStanaloneServer )
            {
               serverdbname = "ObneDexClientDB";
            }
            string Param_ServerDBPath = ServerDBPath;

            if (!Directory.Exists(Param_ServerDBPath))
            {
                Directory.CreateDirectory(Param_ServerDBPath);
            }

            // createserverDBTables runs before the other steps here, since
            // FixstanaloneDBINServerDB writes to DBList and the column loop below needs Device.
            if (!System.IO.File.Exists(Param_ServerDBPath + serverDBname))
            {
                // ADOX.Catalog.Create makes the empty .mdb file described by the connection
                // string.
                ADOX.Catalog catalog = new ADOX.Catalog();
                String sqlDBPath = "provider=Microsoft.Jet.OleDb.4.0;Data Source=" + Param_ServerDBPath + "Server.mdb;Jet OLEDB:Database Password=SERVER_DB_PASSWORD_PLACEHOLDER;";
                catalog.Create(sqlDBPath);
                catalog = null;



                if (createserverDBTables())
                {
                    FixstanaloneDBINServerDB();
                    createserverDBOnlyADMSTables("");
                    // Device is the catalogue's table here: the standalone Device columns it lacks.
                    foreach (string column in new[] { "MaxPackageSize Integer", "PushVersion Text", "SessionID Text", "DeviceType Text", "AccSupportFunList Text",
                        "MachineType Text", "RegistryCode Text", "Stamp Text", "FirmVer varchar(50)", "AccCount Integer", "DateFmtFunOn Integer",
                        "IRTempDetectionFunOn varchar(1)", "MaskDetectionFunOn varchar(1)", "UserPicURLFunOn varchar(1) Default '0'", "MultiBioDataSupport varchar(50)",
                        "MultiBioPhotoSupport varchar(50)", "MultiBioVersion varchar(100)", "MultiBioCount varchar(100)", "MaxMultiBioDataCount varchar(100)",
                        "MaxMultiBioPhotoCount varchar(100)", "TransTables varchar(100)", "TerminalID Integer" })
                        if (!CheckIfTableFieldsExist("", "Device", column.Split(' ')[0], ""))
                            Excute_SQL("", "Alter table Device add " + column + ";");

                }

            }
            else
            {
                // An existing catalogue still goes through createserverDBTables, which creates or
                // alters only what its probes find missing.
                createserverDBTables(true);
                FixstanaloneDBINServerDB();
            }
        }

        /// <summary>
        /// Reads RunMode/LastSeletedDB from the INI file next to the entry executable; any failure,
        /// such as having no entry assembly, gives "".
        /// </summary>
        public static string GetDefaultDBSelected()
        {
            try
            {
                string inidefault = System.IO.Path.GetDirectoryName(Assembly.GetEntryAssembly().Location) + "\\PushGrServerInfo.ini";
                string seldef = IniFileHelper.ReadValue("RunMode", "LastSeletedDB", inidefault, "");
                return seldef;
            }
            catch { }
            return "";
        }
        /// <summary>
        /// Returns the second ':'-separated token of the stored selection, through two GetToken
        /// calls, or "" when nothing is stored.
        /// </summary>
        public static string GetDefaultDBSelectedName()
        {
            string seldef = GetDefaultDBSelected();
            if (seldef != "")
            {
                string token = T11.GetToken(ref seldef, ":");
                token = T11.GetToken(ref seldef, ":");
                return token;
            }
            else
                return "";
        }

        /// <summary>
        /// Only a standalone server resolves serials to databases; any other configuration returns
        /// "". A null DBName from the lookup is also turned into "".
        /// </summary>
        public static string GetCurrentDBName(string DevSerial, string commands = "")
        {
            if (CommonClass.serverRec.IsStanaloneServer)
            {
                string relayD = GetDevSerialDBRec(DevSerial, commands).DBName;
                if (relayD == null) relayD = "";
                return relayD;
            }
                else
            return "" ;
        }
        /// <summary>
        /// Resolves the serial without the standalone check, passing on GetDevSerialDBRec's DBName
        /// as it is.
        /// </summary>
        public static string GetClLeintDBName(string DevSerial, string commands)
        {
            return GetDevSerialDBRec(DevSerial, commands).DBName;
        }
        /// <summary>
        /// Fills a new DataSet with one table named strTable from SQL over ODBC; on error it logs
        /// the message with the SQL text and returns null. Fill opens and closes conn itself when
        /// it arrives closed.
        /// </summary>
        public static DataSet FillDatasetOneTableMySQL(OdbcConnection conn,string SQL,  string strTable)
        {
            try
            {
                OdbcDataAdapter adapter;

                adapter = new OdbcDataAdapter(SQL, conn);
                DataSet oDset = new DataSet();
                adapter.Fill(oDset, strTable);
                return oDset;
            }
            catch (Exception ex)
            {
                CommonClass.T11.AddToLog("FillDatasetOneTable:" + ex.Message + ":" + SQL, 0);
                return null;
            }

        }
        /// <summary>
        /// A null DataSet from the fill makes Tables throw, which lands in the catch and returns
        /// null, so null stands for any failure.
        /// </summary>
        public static DataTable OpenRecordSetMySQL(OdbcConnection DBconnection, string SQL)
        {
            try
            {
                DataSet oDset = FillDatasetOneTableMySQL(DBconnection, SQL, "tab0");
                DataTable rsRead = oDset.Tables[0];
                return rsRead;
            }
            catch (Exception)
            {
                return null; //false
            }

        }
        /// <summary>
        /// SQL Server twin of FillDatasetOneTableMySQL, with the same null-on-error rule.
        /// </summary>
        public static DataSet FillDatasetOneTableSQL(SqlConnection conn, string SQL, string strTable)
        {
            try
            {
                SqlDataAdapter adapter;

                adapter = new SqlDataAdapter(SQL, conn);
                DataSet oDset = new DataSet();
                adapter.Fill(oDset, strTable);
                return oDset;
            }
            catch (Exception ex)
            {
                CommonClass.T11.AddToLog("FillDatasetOneTable:" + ex.Message + ":" + SQL, 0);
                return null;
            }

        }
        /// <summary>
        /// A null DataSet from the fill is turned into a null table by the catch, as in the MySQL
        /// version.
        /// </summary>
        public static DataTable OpenRecordSetSQL(SqlConnection DBconnection, string SQL)
        {
            try
            {
                DataSet oDset = FillDatasetOneTableSQL(DBconnection, SQL, "tab0");
                DataTable rsRead = oDset.Tables[0];
                return rsRead;
            }
            catch (Exception)
            {
                return null; //false
            }

        }
        /// <summary>
        /// OLE DB twin of FillDatasetOneTableMySQL; its log line leaves out the SQL text.
        /// </summary>
        public static DataSet FillDatasetOneTableOLE(OleDbConnection conn, string SQL, string strTable)
        {
            try
            {
                OleDbDataAdapter adapter;

                adapter = new OleDbDataAdapter(SQL, conn);
                DataSet oDset = new DataSet();
                adapter.Fill(oDset, strTable);
                return oDset;
            }
            catch (Exception ex)
            {
                CommonClass.T11.AddToLog("FillDatasetOneTable:" + ex.Message, 0);
                return null;
            }

        }
        /// <summary>
        /// Reads one table through OLE DB and then closes the connection. The Close matters for
        /// connections from getServerDBConnection, which arrive open when their open succeeded and
        /// which Fill leaves open.
        /// </summary>
        public static DataTable OpenRecordSetOLE(OleDbConnection DBconnection, string SQL)
        {
            try
            {
                DataSet oDset = FillDatasetOneTableOLE(DBconnection, SQL, "tab0");
                DataTable rsRead = oDset.Tables[0];
                DBconnection.Close();

                return rsRead;
            }
            catch (Exception ex)
            {
                CommonClass.T11.AddToLog(ex.Message, 0);
                return null; //false
            }

        }
        /// <summary>
        /// Builds a new OLE DB connection from dbName's connection string on each call; the
        /// overload above closes it after reading.
        /// </summary>
        public static DataTable OpenRecordSetOLE(string dbName, string SQL)
        {
           
            OleDbConnection DBconnection =new OleDbConnection( GetConnectionString(dbName));
            
            return OpenRecordSetOLE(DBconnection, SQL);

        }
        /// <summary>
        /// SQL Server form of the by-name helper; Fill opens and closes the new connection.
        /// </summary>
        public static DataTable OpenRecordSetSQL(string dbName, string SQL)
        {
            
            SqlConnection DBconnection = new SqlConnection(GetConnectionString(dbName));

            return OpenRecordSetSQL(DBconnection, SQL);

        }
        /// <summary>
        /// MySQL form; the statement goes through FixMySQLStatement first.
        /// </summary>
        public static DataTable OpenRecordSetMySQL(string dbName, string SQL)
        {
            SQL = FixMySQLStatement(dbName, SQL);
            OdbcConnection DBconnection =new OdbcConnection(GetConnectionString(dbName));
            
            return OpenRecordSetMySQL(DBconnection, SQL);

        }
        /// <summary>
        /// Reads a table from any registered database by name, choosing the provider from dbtype:
        /// Access, MySQL, or SQL Server for every other type. Returns null on failure.
        /// </summary>
        public static DataTable OpenRecordSet(string dbName, string SQL)
        {
            DBData dbx = GetDBRec(dbName);
            if (dbx.dbtype == DBConnType.Access)
            {
                return OpenRecordSetOLE(dbName, SQL);
            }
            else
            if (dbx.dbtype == DBConnType.MySQL)
                return OpenRecordSetMySQL(dbName, SQL);
            else
                 return OpenRecordSetSQL(dbName, SQL);
        }
        /// <summary>
        /// Copies every device of dbname to the Access side through DeviceDal.AddAccess; the first
        /// exception stops the copy and is swallowed, so devices copied before it stay.
        /// </summary>
        public static void MigrateDevicesToAccess(string dbname)
        {
            try
            {

                List<Model.DeviceModel> list = Dal.DeviceDal.GetAllList(dbname);
                int i = 0;
                i = 0;
                for (; i < list.Count; i++)
                {
                   
                    DeviceDal.AddAccess(dbname, list[i]);
                }
            }
            catch { }
        }
        /// <summary>
        /// Copies faces, both fingerprint template versions and user info to the Access side, each
        /// kind in its own try so a failure in one kind does not stop the others.
        /// </summary>
        public static void MigrateUsersToAccess(string dbname)
        {
            try
            {
                List<Model.FaceModel> list = Dal.FaceDal.Get(dbname);
                foreach (Model.FaceModel d in list)
                {

                    Dal.FaceDal.AddAccess(dbname, d);
                }
            }
            catch { }
            try
            {
                List<Model.FPVer10Model> list = Dal.FPVer10Dal.Get(dbname);
                foreach (Model.FPVer10Model d in list)
                {

                    Dal.FPVer10Dal.AddAccess(dbname, d);
                }
            }
            catch { }
            try
            {
                List<Model.FPVer9Model> list = Dal.FPVer9Dal.Get(dbname);
                foreach (Model.FPVer9Model d in list)
                {

                    Dal.FPVer9Dal.AddAccess(dbname, d);
                }
            }
            catch { }
            try
            {
                List<Model.UserInfoModel> list = Dal.UserInfoDal.Get(dbname);
                foreach (Model.UserInfoModel d in list)
                {
                    Dal.UserInfoDal.AddAccess(dbname, d);
                }
            }
            catch { }

        }
        /// <summary>
        /// Copies each workcode of dbname through WorkcodeDal.AddAccess, stopping silently at the
        /// first error.
        /// </summary>
        public static void MigrateWorkcodeToAccess(string dbname)
        {
            try
            {
                List<Model.WorkcodeModel> list = Dal.WorkcodeDal.Get(dbname);
                foreach (Model.WorkcodeModel d in list)
                {
                    WorkcodeDal.AddAccess(dbname,d);
                }
            }
            catch
            {

            }

        }
        public static void MigrateAttLogToAccess()
        {
        }

        /// <summary>
        /// Reads TableName's columns from dbname's SQLite file and replays each row as an INSERT on
        /// dbname through Exec_S_Access. Values are formatted by the .NET type of each column:
        /// dates through SqlAccessSqlDatetime, numbers as invariant-culture text, and everything
        /// else through QuotedStr; the whole script is then printed to the console.
        /// </summary>
        public static void MigrateDBToIntime(string dbname,SQLiteConnection connection, string TableName, string FieldsNames)
        {

            StringBuilder sb = new StringBuilder();
            sb.Append("select " + FieldsNames + " from " + TableName );
            string sql = "";
            
            using (SQLiteDataReader sqliteDataReader = SqliteHelper2.ExecuteReader(dbname, sb.ToString()))
            {
                // All rows are concatenated into one script before anything is written, so the
                // target receives nothing if reading fails part way.
                while (sqliteDataReader.Read())
                {
                    string tfields = FieldsNames.Replace('[', ' ').Replace(']', ' ');
                    string fi = "";
                    string dat = "";
                    string fields="";
                    for (int i = 0; i < sqliteDataReader.FieldCount; i++)
                    {
                        fi = sqliteDataReader.GetName(i).ToString().Trim();
                        // Columns with an empty name are skipped.
                        if (fi != "")
                        {
                            // The type test compares the upper-cased Type.ToString() name such as
                            // System.DateTime; a date value is read as text and parsed with
                            // Convert.ToDateTime before formatting.
                            if (sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.Date".ToString().ToUpper() || sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.DateTime2".ToString().ToUpper() || sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.DateTime".ToString().ToUpper()
                                                                       || sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.Time".ToString().ToUpper()
                                                                       || sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.DateTimeOffset".ToString().ToUpper())
                            {
                                if (sqliteDataReader.GetOrdinal(fi) >= 0)
                                {
                                    // A comma goes before every value but the first, in both the
                                    // column list and the value list.
                                    if (dat != "")
                                    {
                                        fields += ",";
                                        dat += ",";
                                    }
                                    fields += "[" + fi + "]";
                                    dat += SqlAccessSqlDatetime(dbname, Convert.ToDateTime(sqliteDataReader.GetString(sqliteDataReader.GetOrdinal(fi))));
                                }

                            }
                            else
                            if (sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.Int".ToString().ToUpper() || sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.Int64".ToString().ToUpper()
                                                               || sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.Int32".ToString().ToUpper()
                                                                       || sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.Int16".ToString().ToUpper()
                                                                       || sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.Float".ToString().ToUpper()
                                                                       || sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.Decimal".ToString().ToUpper()
                                                                       || sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.BigInt".ToString().ToUpper()
                                                                       || sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.Money".ToString().ToUpper()
                                                                       || sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.Real".ToString().ToUpper()
                                                                       || sqliteDataReader.GetFieldType(i).ToString().ToUpper() == "System.TinyInt".ToString().ToUpper())
                            {
                                if (sqliteDataReader.GetOrdinal(fi) >= 0)
                                {
                                    if (dat != "")
                                    {
                                        fields += ",";
                                        dat += ",";
                                    }
                                    fields += "[" + fi + "]";
                                    // Invariant culture keeps '.' as the decimal separator, so
                                    // 12.5 is written as 12.5 even where the local culture would
                                    // write 12,5.
                                    dat += Convert.ToString(sqliteDataReader.GetValue(sqliteDataReader.GetOrdinal(fi)), System.Globalization.CultureInfo.InvariantCulture);
                                }
                            }
                            else
                            {
                                if (sqliteDataReader.GetOrdinal(fi) >= 0)
                                {
                                    if (dat != "")
                                    {
                                        fields += ",";
                                        dat += ",";
                                    }
                                    fields += "[" + fi + "]";
                                    // Values of other types are read with GetString and passed
                                    // through QuotedStr.
                                    dat += T11.QuotedStr(sqliteDataReader.GetString(sqliteDataReader.GetOrdinal(fi)));
                                }
                            }
                        }
                    }
                    // Each row becomes "insert into [T] (cols) values (vals);", for example
                    // ([ID],[PIN]) with 5 and the quoted PIN; the trailing ';' lets Exec_S_Access
                    // split the script into rows again.
                    sql += "insert into [" + TableName + "] (" + fields + ") values (" + dat + ");";
                }
            }
            // Nothing runs when the table had no rows.
            if (sql != "")
                Exec_S_Access(dbname, sql);
            CommonClass.ConsoleWrite(sql);

        }
        /// <summary>
        /// Opens the SQLite file for dbname, creating it if needed, creates any missing tables and
        /// unique indexes, adds columns that older files lack and, outside server mode, empties the
        /// main tables. The open connection is returned and belongs to the caller.
        /// </summary>
        public static SQLiteConnection openDataBase(string dbname)
        {
          
            string databasePath = SqliteHelper2.ConnString(dbname);
            SQLiteConnection connection = new SQLiteConnection(databasePath);
            connection.Open();
           // Every CREATE uses IF NOT EXISTS, so tables already in the file are left as they are.
           SQLiteCommand cmd = new SQLiteCommand("CREATE TABLE IF NOT EXISTS [AttLog] ([ID]  integer PRIMARY KEY AUTOINCREMENT,[PIN]  Varchar(50),[AttTime]  datetime,[Status]  varchar(10),[Verify]  varchar(10),[WorkCode]  Varchar(50),[Reserved1]  varchar(50),[Reserved2]  varchar(50),[DeviceID]  varchar(50),[Temprature]  varchar(10));", connection);
            cmd.ExecuteNonQuery();
            cmd.CommandText = "CREATE TABLE IF NOT EXISTS [Face] ([ID]  integer PRIMARY KEY AUTOINCREMENT,[PIN]  Varchar(50),[FID]  varchar(2),[Size]  smallint,[Valid]  varchar(1),[TmpStr]  varchar(60000),[Version]  varchar(10),[Reserved]  INt);";
            cmd.ExecuteNonQuery();
            cmd.CommandText = "CREATE TABLE IF NOT EXISTS [FPVer10] ([ID]  integer PRIMARY KEY AUTOINCREMENT,[PIN]  Varchar(50),[FID]  varchar(2),[Size]  smallint,[Valid]  varchar(1),[TmpStr]  varchar(8000),[Version]  varchar(10),[Reserved]  INt);";
            cmd.ExecuteNonQuery();
            cmd.CommandText = "CREATE TABLE IF NOT EXISTS [FPVer9] ([ID]  integer PRIMARY KEY AUTOINCREMENT,[PIN]  Varchar(50),[FID]  varchar(2),[Size]  smallint,[Valid]  varchar(1),[TmpStr]  varchar(8000),[Version]  varchar(10),[Reserved]  smallint);";
            cmd.ExecuteNonQuery();
            cmd.CommandText = "CREATE TABLE IF NOT EXISTS [SMS] (  [ID] INTEGER PRIMARY KEY AUTOINCREMENT,   [SMSId] INTEGER,   [Type] INTEGER,   [ValidTime] INTEGER,   [BeginTime] DATETIME,   [UserID] CHAR(50),   [Content] CHAR(320));";
            cmd.ExecuteNonQuery();

            cmd.CommandText = "CREATE TABLE IF NOT EXISTS [Workcode] (  [ID] integer PRIMARY KEY AUTOINCREMENT,   [workcode] varchar(4) NOT NULL,   [workname] varchar(50));";
            cmd.ExecuteNonQuery();

            // Unique index on AttLog (PIN, AttTime): a second log for the same PIN and time is
            // rejected by SQLite.
            cmd.CommandText = "CREATE UNIQUE INDEX IF NOT EXISTS  [Unique_Record] ON [AttLog] ([PIN] ASC, [AttTime] ASC);";
            cmd.ExecuteNonQuery();
            cmd.CommandText = "CREATE TABLE IF NOT EXISTS [BIODATA] ([ID]  integer PRIMARY KEY AUTOINCREMENT,[PIN]  Varchar(50),[No]   varchar(2),[Index]  varchar(2),[Valid]  varchar(2),[Duress]  varchar(2),[Type]  varchar(1),[MajorVer] smallint,[MinorVer] smallint,[Format] varchar(2),[TmpStr]  varchar(60000))";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS  [AccessLevel] (
                        [ID]  INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL,
                        [TimeZoneID]  INTEGER,
                        [Name]  varchar(50),
                        [DoorID]  INTEGER
                        );";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[AccType] (
                        [ID]  INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL,
                        [EventCode]  INTEGER,
                        [Event]  TEXT
                        );";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[Device] (
                        [ID]  integer PRIMARY KEY AUTOINCREMENT,
                        [DevSN]  varchar(50),
                        [DevName]  varchar(50),
                        [ErrorDelay]  varchar(50),
                        [Delay]  varchar(50),
                        [TransTables]  varchar(100),
                        [Realtime]  varchar(1),
                        [TransInterval]  varchar(10),
                        [TransTimes]  varchar(60),
                        [MaxPackageSize]  INTEGER,
                        [PushVersion]  TEXT,
                        [SessionID]  TEXT,
                        [DeviceType]  TEXT,
                        [AccSupportFunList]  TEXT,
                        [MachineType]  TEXT,
                        [RegistryCode]  TEXT,
                        [Stamp]  TEXT,
                        [Encrypt]  varchar(1),
                        [LastRequestTime]  datetime,
                        [DevIP]  varchar(50),
                        [DevMac]  varchar(50),
                        [DevFPVersion]  varchar(50),
                        [FirmVer]  varchar(50),
                        [UserCount]  int,
                        [AccCount]  int,
                        [FpCount]  int,
                        [TimeZone]  varchar(50),
                        [Timeout]  int,
                        [SyncTime]  int,
                        [DateFmtFunOn]  INTEGER,
                        [VendorName]  varchar(50),
                        [IRTempDetectionFunOn]  varchar(1),
                        [MaskDetectionFunOn]  varchar(1),
                        [UserPicURLFunOn]  varchar(1) DEFAULT '0',
                        [MultiBioDataSupport]  varchar(50),
                        [MultiBioPhotoSupport]  varchar(50),
                        [MultiBioVersion]  varchar(100),
                        [MultiBioCount]  varchar(100),
                        [MaxMultiBioDataCount]  varchar(100),
                        [MaxMultiBioPhotoCount]  varchar(100),
                        [ATTLOGStamp] varchar(50), 
                        [OPERLOGStamp] varchar(50), 
                        [ATTPHOTOStamp] varchar(50), 
                        [TransFlag] varchar(100),
                        [DevFirmwareVersion] varchar(50),
                         [AttCount] int
                        ); ";
            cmd.ExecuteNonQuery();
            // One Device row per DevSN; inserting a duplicate serial fails.
            cmd.CommandText = @"CREATE UNIQUE INDEX IF NOT EXISTS  [Unique_DevSN2]
                                    ON[Device]([DevSN] ASC); ";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[DeviceCmds] (
                        [ID] integer  PRIMARY KEY AUTOINCREMENT NULL,
                        [DevSN] varchar(50)  NULL,
                        [Content] TEXT  NULL,
                        [CommitTime] datetime  NULL,
                        [TransTime] datetime  NULL,
                        [ResponseTime] datetime  NULL,
                        [ReturnValue] varchar(8000)  NULL
                        );";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[ErrorLog] (
                        [ID]  INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL,
                        [ErrCode]  varchar(100) NOT NULL,
                        [ErrMsg]  TEXT,
                        [DataOrigin]  varchar(50),
                        [CmdId]  varchar(100),
                        [Additional]  TEXT,
                        [DeviceID]  varchar(50)
                        );";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[HolidayPush] (
                        [ID]  INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL,
                        [Name]  varchar(50),
                        [StartDay]  varchar(50),
                        [EndDay]  varchar(50),
                        [Type]  INTEGER,
                        [Loop]  INTEGER
                        );";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[OpLog] (
                        [ID]  integer PRIMARY KEY AUTOINCREMENT,
                        [Operator]  Varchar(50),
                        [OpTime]  datetime,
                        [OpType]  varchar(10),
                        [User]  varchar(50),
                        [Obj1]  Varchar(50),
                        [Obj2]  varchar(50),
                        [Obj3]  varchar(50),
                        [Obj4]  varchar(50),
                        [DeviceID]  varchar(50)
                        );";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[RealtimeLog] (
                        [ID]  INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL,
                        [DevSN]  varchar(50),
                        [Time]  datetime,
                        [Pin]  varchar(50),
                        [CardNo]  varchar(50),
                        [EventAddr]  INTEGER,
                        [Event]  INTEGER,
                        [InOutStatus]  INTEGER,
                        [VerifyType]  INTEGER,
                        [DevIndex]  INTEGER,
                        [MaskFlag]  INTEGER,
                        [Temperature]  varchar(50)
                        );";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[TimeZone] (
                        [ID]  INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL,
                        [Name]  varchar(50),
                        [day1s1]  varchar(5) DEFAULT NULL,
                        [day1e1]  varchar(5) DEFAULT NULL,
                        [day1s2]  varchar(5) DEFAULT NULL,
                        [day1e2]  varchar(5) DEFAULT NULL,
                        [day1s3]  varchar(5) DEFAULT NULL,
                        [day1e3]  varchar(5) DEFAULT NULL,
                        [day2s1]  varchar(5) DEFAULT NULL,
                        [day2e1]  varchar(5) DEFAULT NULL,
                        [day2s2]  varchar(5) DEFAULT NULL,
                        [day2e2]  varchar(5) DEFAULT NULL,
                        [day2s3]  varchar(5) DEFAULT NULL,
                        [day2e3]  varchar(5) DEFAULT NULL,
                        [day3s1]  varchar(5) DEFAULT NULL,
                        [day3e1]  varchar(5) DEFAULT NULL,
                        [day3s2]  varchar(5) DEFAULT NULL,
                        [day3e2]  varchar(5) DEFAULT NULL,
                        [day3s3]  varchar(5) DEFAULT NULL,
                        [day3e3]  varchar(5) DEFAULT NULL,
                        [day4s1]  varchar(5) DEFAULT NULL,
                        [day4e1]  varchar(5) DEFAULT NULL,
                        [day4s2]  varchar(5) DEFAULT NULL,
                        [day4e2]  varchar(5) DEFAULT NULL,
                        [day4s3]  varchar(5) DEFAULT NULL,
                        [day4e3]  varchar(5) DEFAULT NULL,
                        [day5s1]  varchar(5) DEFAULT NULL,
                        [day5e1]  varchar(5) DEFAULT NULL,
                        [day5s2]  varchar(5) DEFAULT NULL,
                        [day5e2]  varchar(5) DEFAULT NULL,
                        [day5s3]  varchar(5) DEFAULT NULL,
                        [day5e3]  varchar(5) DEFAULT NULL,
                        [day6s1]  varchar(5) DEFAULT NULL,
                        [day6e1]  varchar(5) DEFAULT NULL,
                        [day6s2]  varchar(5) DEFAULT NULL,
                        [day6e2]  varchar(5) DEFAULT NULL,
                        [day6s3]  varchar(5) DEFAULT NULL,
                        [day6e3]  varchar(5) DEFAULT NULL,
                        [day7s1]  varchar(5) DEFAULT NULL,
                        [day7e1]  varchar(5) DEFAULT NULL,
                        [day7s2]  varchar(5) DEFAULT NULL,
                        [day7e2]  varchar(5) DEFAULT NULL,
                        [day7s3]  varchar(5) DEFAULT NULL,
                        [day7e3]  varchar(5) DEFAULT NULL,
                        [holiday1s1]  varchar(5) DEFAULT NULL,
                        [holiday1e1]  varchar(5) DEFAULT NULL,
                        [holiday1s2]  varchar(5) DEFAULT NULL,
                        [holiday1e2]  varchar(5) DEFAULT NULL,
                        [holiday1s3]  varchar(5) DEFAULT NULL,
                        [holiday1e3]  varchar(5) DEFAULT NULL,
                        [holiday2s1]  varchar(5) DEFAULT NULL,
                        [holiday2e1]  varchar(5) DEFAULT NULL,
                        [holiday2s2]  varchar(5) DEFAULT NULL,
                        [holiday2e2]  varchar(5) DEFAULT NULL,
                        [holiday2s3]  varchar(5) DEFAULT NULL,
                        [holiday2e3]  varchar(5) DEFAULT NULL,
                        [holiday3s1]  varchar(5) DEFAULT NULL,
                        [holiday3e1]  varchar(5) DEFAULT NULL,
                        [holiday3s2]  varchar(5) DEFAULT NULL,
                        [holiday3e2]  varchar(5) DEFAULT NULL,
                        [holiday3s3]  varchar(5) DEFAULT NULL,
                        [holiday3e3]  varchar(5) DEFAULT NULL
                        );";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[TmpBioData] (
                          [ID] INTEGER PRIMARY KEY AUTOINCREMENT, 
                          [Pin] varchar(50), 
                          [No] varchar(2) default '0', 
                          [Index] varchar(2), 
                          [Valid] varchar(1) default '1', 
                          [Duress] varchar(1) default '0', 
                          [Type] varchar(2), 
                          [MajorVer] varchar(20), 
                          [MinorVer] varchar(20), 
                          [Format] varchar(20), 
                          [Tmp] text
                        );";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[TmpBioPhoto] (
                          [ID] INTEGER PRIMARY KEY AUTOINCREMENT, 
                          [Pin] varchar(50), 
                          [FileName] varchar(100), 
                          [Type] varchar(20), 
                          [Size] INTEGER default 0,   
                          [Content] text
                        );";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[TmpFace] (
                          [ID] INTEGER PRIMARY KEY AUTOINCREMENT, 
                          [Pin] varchar(50), 
                          [Fid] varchar(2) default '0', 
                          [Size] INTEGER default 0, 
                          [Valid] varchar(1) default '1',
                          [Tmp] text,
                          [Ver] varchar(20)
                        );";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[TmpFP] (
                        [ID]  INTEGER PRIMARY KEY AUTOINCREMENT,
                        [Pin]  varchar(50),
                        [Fid]  varchar(2) DEFAULT '0',
                        [Size]  INTEGER DEFAULT 0,
                        [Valid]  varchar(1) DEFAULT '1',
                        [Tmp]  text,
                        [MajorVer]  varchar(20),
                        [MinorVer]  varchar(20),
                        [Duress]  varchar(1) DEFAULT '0'
                        );";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[TmpFvein] (
                          [ID] INTEGER PRIMARY KEY AUTOINCREMENT, 
                          [Pin] varchar(50), 
                          [Fid] varchar(2) default '0',   
                          [Index] varchar(2) default '0',  
                          [Size] INTEGER default 0, 
                          [Valid] varchar(1) default '1',
                          [Tmp] text,
                          [Ver] varchar(20),   
                          [Duress] varchar(1) default '0'
                        );";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[TmpUserPic] (
                          [ID] INTEGER PRIMARY KEY AUTOINCREMENT, 
                          [Pin] varchar(50), 
                          [FileName] varchar(100), 
                          [Size] INTEGER default 0,   
                          [Content] text
                        );";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[UserInfo] (
                        [ID]  integer PRIMARY KEY AUTOINCREMENT,
                        [DevSN]  Varchar(50),
                        [PIN]  varchar(50),
                        [UserName]  varchar(20),
                        [Passwd]  varchar(20),
                        [IDCard]  varchar(50),
                        [Grp]  varchar(50),
                        [StartTime]  varchar(50),
                        [EndTime]  varchar(50),
                        [Pri]  varchar(2),
                        [Disable]  INTEGER,
                        [Verify]  INTEGER,
                        [AccessLevelID]  INTEGER
                        );";
            cmd.ExecuteNonQuery();
            // One UserInfo row per PIN.
            cmd.CommandText = @"CREATE UNIQUE INDEX IF NOT EXISTS  [Unique_PIN2]
            ON[UserInfo]([PIN] ASC); ";
            cmd.ExecuteNonQuery();
            cmd.CommandText = @"CREATE TABLE   IF NOT EXISTS[VerifyType] (
                         [ID]  INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL,
                        [TypeCode]  INTEGER,
                        [Type]  TEXT
                        );";
            cmd.ExecuteNonQuery();
           

            // Missing columns are added one by one when their probe fails; each probe opens its
            // own connection through ExecuteReader, while the ALTER runs on this connection.
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "MaxPackageSize"))
            {
                cmd.CommandText = "Alter table Device  add MaxPackageSize INTEGER;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "PushVersion"))
            {
                cmd.CommandText = "Alter table Device  add PushVersion TEXT;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "SessionID"))
            {
                cmd.CommandText = "Alter table Device  add SessionID TEXT;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "DeviceType"))
            {
                cmd.CommandText = "Alter table Device  add DeviceType TEXT;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "AccSupportFunList"))
            {
                cmd.CommandText = "Alter table Device  add AccSupportFunList TEXT;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "MachineType"))
            {
                cmd.CommandText = "Alter table Device  add MachineType TEXT;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "RegistryCode"))
            {
                cmd.CommandText = "Alter table Device  add RegistryCode TEXT;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "Stamp"))
            {
                cmd.CommandText = "Alter table Device  add Stamp TEXT;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "FirmVer"))
            {
                cmd.CommandText = "Alter table Device  add FirmVer varchar(50);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "AccCount"))
            {
                cmd.CommandText = "Alter table Device  add AccCount int;";
                cmd.ExecuteNonQuery();

            }

           

            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "DateFmtFunOn"))
            {
                cmd.CommandText = "Alter table Device  add DateFmtFunOn INTEGER;";
                cmd.ExecuteNonQuery();

            }

            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "IRTempDetectionFunOn"))
            {
                cmd.CommandText = "Alter table Device  add IRTempDetectionFunOn varchar(1);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "MaskDetectionFunOn"))
            {
                cmd.CommandText = "Alter table Device  add MaskDetectionFunOn varchar(1);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "UserPicURLFunOn"))
            {
                cmd.CommandText = "Alter table Device  add UserPicURLFunOn varchar(1) DEFAULT '0';";
                cmd.ExecuteNonQuery();

            }

            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "MultiBioDataSupport"))
            {
                cmd.CommandText = "Alter table Device  add MultiBioDataSupport varchar(50);";
                cmd.ExecuteNonQuery();

            }

            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "MultiBioPhotoSupport"))
            {
                cmd.CommandText = "Alter table Device  add MultiBioPhotoSupport varchar(50);";
                cmd.ExecuteNonQuery();

            }

            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "MultiBioVersion"))
            {
                cmd.CommandText = "Alter table Device  add MultiBioVersion varchar(100);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "MultiBioCount"))
            {
                cmd.CommandText = "Alter table Device  add MultiBioCount varchar(100);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "MaxMultiBioDataCount"))
            {
                cmd.CommandText = "Alter table Device  add MaxMultiBioDataCount varchar(100);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "MaxMultiBioPhotoCount"))
            {
                cmd.CommandText = "Alter table Device  add MaxMultiBioPhotoCount varchar(100);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "ATTLOGStamp"))
            {
                cmd.CommandText = "Alter table Device  add ATTLOGStamp varchar(50);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "OPERLOGStamp"))
            {
                cmd.CommandText = "Alter table Device  add OPERLOGStamp varchar(50);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "ATTPHOTOStamp"))
            {
                cmd.CommandText = "Alter table Device  add ATTPHOTOStamp varchar(50);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "TransFlag"))
            {
                cmd.CommandText = "Alter table Device  add TransFlag varchar(100);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "DevFirmwareVersion"))
            {
                cmd.CommandText = "Alter table Device  add DevFirmwareVersion varchar(50);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "AttCount"))
            {
                cmd.CommandText = "Alter table Device  add AttCount int;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "UserInfo", "StartTime"))
            {
                cmd.CommandText = "Alter table UserInfo  add StartTime varchar(50);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "UserInfo", "EndTime"))
            {
                cmd.CommandText = "Alter table UserInfo  add EndTime varchar(50);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "UserInfo", "Disable"))
            {
                cmd.CommandText = "Alter table UserInfo  add [Disable] INTEGER;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "UserInfo", "Verify"))
            {
                cmd.CommandText = "Alter table UserInfo  add [Verify] INTEGER;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "UserInfo", "AccessLevelID"))
            {
                cmd.CommandText = "Alter table UserInfo  add AccessLevelID INTEGER;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "AttLog", "MaskFlag"))
            {
                cmd.CommandText = "Alter table AttLog  add MaskFlag INTEGER;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Face", "Reserved"))
            {
                cmd.CommandText = "Alter table Face  add Reserved INTEGER;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "AttLog", "CardNo"))
            {
                cmd.CommandText = "Alter table AttLog  add CardNo varchar(50);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "AttLog", "EventAddr"))
            {
                cmd.CommandText = "Alter table AttLog  add  EventAddr INTEGER;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "AttLog", "Event"))
            {
                cmd.CommandText = "Alter table AttLog  add  Event INTEGER;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "AttLog", "InOutStatus"))
            {
                cmd.CommandText = "Alter table AttLog  add  InOutStatus INTEGER;";
                cmd.ExecuteNonQuery();

            }

            if (!CheckIfTableFieldsExist(dbname, connection, "AttLog", "DevIndex"))
            {
                cmd.CommandText = "Alter table AttLog  add  DevIndex INTEGER;";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "AttLog", "MaskFlag"))
            {
                cmd.CommandText = "Alter table AttLog  add  MaskFlag INTEGER;";
                cmd.ExecuteNonQuery();

            }
            
            if (!CheckIfTableFieldsExist(dbname, connection, "Device", "TransTables"))
            {
                cmd.CommandText = "Alter table Device  add  TransTables   varchar(100);";
                cmd.ExecuteNonQuery();

            }
            if (!CheckIfTableFieldsExist(dbname, connection, "Attlog", "VerifyType"))
            {
                cmd.CommandText = "Alter table Attlog  add  VerifyType   INTEGER;";
                cmd.ExecuteNonQuery();

            }

            // Outside server mode the listed tables are emptied on every call, so their data does
            // not survive a rerun of this method.
            if (!CommonClass.gConnRec.Iservermode)
            {
                cmd.CommandText = "Delete from [AttLog];";
                cmd.ExecuteNonQuery();
                cmd.CommandText = "Delete from [Device];";
                cmd.ExecuteNonQuery();
                cmd.CommandText = "Delete from [DeviceCmds];";
                cmd.ExecuteNonQuery();
                cmd.CommandText = "Delete from [Face];";
                cmd.ExecuteNonQuery();
                cmd.CommandText = "Delete from [FPVer10] ;";
                cmd.ExecuteNonQuery();
                cmd.CommandText = "Delete from [FPVer9] ;";
                cmd.ExecuteNonQuery();
                cmd.CommandText = "Delete from [OpLog] ;";
                cmd.ExecuteNonQuery();
                cmd.CommandText = "Delete from [SMS];";
                cmd.ExecuteNonQuery();
                cmd.CommandText = "Delete from [UserInfo];";
                cmd.ExecuteNonQuery();
                cmd.CommandText = "Delete from [Workcode] ;";
                cmd.ExecuteNonQuery();
            }


            return connection;

        }
        /// <summary>
        /// Empties four tables of dbname through Exec_S_Access and then copies the workcodes back
        /// in with MigrateWorkcodeToAccess.
        /// </summary>
        public static void TransferDataBase(string dbname)
        {
            string databasepath =  connString; 
            SqliteHelper2.Exec_S_Access(dbname, "Delete from [DeviceCmds];Delete from [OpLog] ;" +
                      "Delete from [SMS];" +
                      "Delete from [Workcode] ;"
                      );
            MigrateWorkcodeToAccess(dbname);




        }

        /// <summary>
        /// Returns the SQLite connection string for dbname. In full mode the file is pushdb plus
        /// the trimmed name in the current directory, so "Pay" gives pushdbPay.db and "" gives
        /// pushdb.db, and that string is also stored in connString; otherwise the stored connString
        /// is returned unchanged.
        /// </summary>
        public static string ConnString(string dbname)
        {
            if (CommonClass.gConnRec.fullmode)
            {
                // Assigning inside the return makes later readers of connString, such as
                // ExecuteManySql, use this file as well.
                return connString = "Data Source=" + System.Environment.CurrentDirectory + @"\pushdb" + dbname.Trim() + ".db";
            }
                else
                    return connString;
        }

        /// <summary>
        /// Convenience form: makes sure the file exists, then runs cmdText on a new connection to
        /// ConnString(dbname).
        /// </summary>
        public static int ExecuteNonQuery(string dbname,string cmdText)
        {
            checkIfDBSQLExist(dbname);
            return SqliteHelper2.ExecuteNonQuery(dbname, SqliteHelper2.ConnString(dbname), cmdText);
        }

        /// <summary>
        /// Runs cmdText on the transaction's connection inside that transaction; committing or
        /// rolling back stays with the caller.
        /// </summary>
        public static int ExecuteNonQuery(string dbname, SQLiteTransaction trans, string cmdText, params SQLiteParameter[] parameters)
        {
            checkIfDBSQLExist(dbname);
            int val = 0;
            using (SQLiteCommand cmd = new SQLiteCommand())
            {
                PrepareCommand(cmd, trans.Connection, trans, cmdText, parameters);
                val = cmd.ExecuteNonQuery();
                // Parameters are cleared so the caller can add the same SQLiteParameter objects to
                // another command.
                cmd.Parameters.Clear();
            }

            return val;
        }

        /// <summary>
        /// Executes sql statement.
        /// </summary>
        /// <param name="connString">connection string</param>
        /// <param name="cmdText">SQL statement</param>
        /// <param name="parameters">if not used,pass "null"</param>
        /// <returns></returns>
        public static int ExecuteNonQuery(string dbname,string connString, string cmdText, params SQLiteParameter[] parameters)
        {
            checkIfDBSQLExist(dbname);
            // The connection is opened by PrepareCommand and closed when the using block disposes
            // it.
            using (SQLiteConnection conn = new SQLiteConnection(connString))
            {
                return SqliteHelper2.ExecuteNonQuery(dbname, conn, cmdText, parameters);
            }
        }

        /// <summary>
        /// Runs cmdText on a caller-supplied connection, opening it if needed, and leaves it open
        /// afterwards.
        /// </summary>
        public static int ExecuteNonQuery(string dbname,SQLiteConnection connection, string cmdText, params SQLiteParameter[] parameters)
        {
            checkIfDBSQLExist(dbname);
            int val = 0;
            using (SQLiteCommand cmd = new SQLiteCommand())
            {
                PrepareCommand(cmd, connection, null, cmdText, parameters);
                val = cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();
            }

            return val;
        }

        /// <summary>
        /// Returns the first column of the first row of cmdText on dbname's SQLite file, or null
        /// when there is no row.
        /// </summary>
        public static object ExecuteScalar(string dbname,string cmdText)
        {
            
            return SqliteHelper2.ExecuteScalar(dbname, SqliteHelper2.ConnString(dbname), cmdText);
        }

        public static object ExecuteScalar(string dbname, string connString, string cmdText)
        {
            // The using block disposes the new connection after the scalar is read.
            using (SQLiteConnection connection = new SQLiteConnection(connString))
            {
                return SqliteHelper2.ExecuteScalar(dbname, connection, cmdText);

            }

        }

        public static object ExecuteScalar(string dbname,SQLiteConnection connection, string cmdText)
        {
            object val;

            using (SQLiteCommand cmd = new SQLiteCommand())
            {
                PrepareCommand(cmd, connection, null, cmdText);
                val = cmd.ExecuteScalar();
             }

            return val;
        }

        /// <summary>
        /// Returns an open reader on dbname's SQLite file; the caller must dispose it, which also
        /// closes the connection.
        /// </summary>
        public static SQLiteDataReader ExecuteReader(string dbname, string cmdText)
        {

            return SqliteHelper2.ExecuteReader(dbname, SqliteHelper2.ConnString(dbname), cmdText, (SQLiteParameter[])null);
        }

        public static SQLiteDataReader ExecuteReader(string dbname, string cmdText, params SQLiteParameter[] parameters)
        {
            return SqliteHelper2.ExecuteReader(dbname, SqliteHelper2.ConnString(dbname), cmdText, parameters);
        }

        /// <summary>
        /// The connection is opened inside PrepareCommand and handed to the reader with
        /// CommandBehavior.CloseConnection, so it lives as long as the reader does. If anything
        /// fails before the reader exists, the connection is closed and the exception is rethrown.
        /// </summary>
        public static SQLiteDataReader ExecuteReader(string dbname, string connString, string cmdText, params SQLiteParameter[] parameters)
        {
            checkIfDBSQLExist(dbname);
            SQLiteConnection conn = new SQLiteConnection(SqliteHelper2.ConnString(dbname));
            SQLiteCommand cmd = new SQLiteCommand();

            try
            {
              
                PrepareCommand(cmd, conn, null, cmdText, parameters);
                SQLiteDataReader rdr = cmd.ExecuteReader(CommandBehavior.CloseConnection);
                cmd.Parameters.Clear();
                return rdr;
            }
            catch
            {
                conn.Close();
                throw;
            }
        }

        /// <summary>
        /// Shared setup for every SQLite command: opens the connection if it is not open, sets the
        /// text and the optional transaction, and adds parameters only when there are some, so a
        /// null array is accepted.
        /// </summary>
        private static void PrepareCommand(SQLiteCommand cmd, SQLiteConnection conn, SQLiteTransaction trans, string cmdText, params SQLiteParameter[] parameters)
        {
            if (conn.State != ConnectionState.Open)
                conn.Open();

            cmd.Connection = conn;
            cmd.CommandText = cmdText;

            if (trans != null)
                cmd.Transaction = trans;

            if (parameters != null && parameters.Length != 0)
            {
                cmd.Parameters.AddRange(parameters);
            }
        }

        /// <summary>
        /// run sql statements in transaction
        /// </summary>
        /// <param name="SQLStringList">sql list</param>
        public static void ExecuteManySql(List<ManySql2> SQLStringList)
        {
            // Runs the list in one transaction on the file named by connString: all statements
            // commit together, and the first failure rolls back the earlier ones and rethrows. If
            // the second of three statements fails, the first is undone and the third never runs.
            using (SQLiteConnection conn = new SQLiteConnection(connString))
            {
                using (SQLiteCommand cmd = new SQLiteCommand())
                {
                    conn.Open();
                    using (SQLiteTransaction trans = conn.BeginTransaction())
                    {
                        try
                        {
                            string cmdText = string.Empty;
                            SQLiteParameter[] par = null;
                            foreach (ManySql2 item in SQLStringList)
                            {
                                cmdText = item.sSql;
                                par = item.Paras;
                                PrepareCommand(cmd, conn, trans, cmdText, par);
                                int val = cmd.ExecuteNonQuery();
                                // Clearing lets the same command object take the next statement's
                                // parameters.
                                cmd.Parameters.Clear();
                            }

                            // The commit happens only after every statement has run; an empty list
                            // commits an empty transaction.
                            trans.Commit();
                        }
                        catch
                        {
                            trans.Rollback();
                            throw;
                        }

                    }

                }

            }
        }
    }
}
