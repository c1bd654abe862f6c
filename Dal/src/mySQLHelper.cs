namespace Dal
{
    public static class mySQLHelper
    {
        /// <summary>The ODBC connection string of a MySQL database through the named driver (e.g. "MySQL ODBC 5.1 Driver").</summary>
        public static string GetConnectionstring(string driver, string server, string port, string user, string password, string database)
        {
            return "Driver={" + driver + "};Server=" + server + ";Port=" + port + ";Database=" + database + ";User=" + user + ";Password=" + password + ";Option=3;";
        }
    }
}
