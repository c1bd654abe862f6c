// Tests of the SQL Server stand-in (stubs/SqlServer) as the web application and the data layer use it:
// System.Data.SqlClient with their connection strings, plain batches, sp_executesql, SqlDataAdapter + SqlCommandBuilder.
// The stand-in must be running on SQLSERVER_PORT (default 14330) with the login of its logins.txt (sa / Standin.1).
using System;
using System.Data;
using System.Data.SqlClient;
using Xunit;

namespace SqlServer.Tests
{
    public class SqlServerTests : IClassFixture<SqlServerTests.Database>
    {
        public class Database
        {
            public readonly string Name = "Test" + Guid.NewGuid().ToString("N").Substring(0, 8);

            public Database()
            {
                Exec(Connect("master"), "CREATE DATABASE [" + Name + "]");
                Exec(Connect(Name),
                    "CREATE TABLE Employees (Emp_id money NOT NULL PRIMARY KEY, Name_a nvarchar(50), Badge nvarchar(20), Dur_id smallint, Firm_id int, UseOverTime bit NOT NULL DEFAULT 0) " +
                    "CREATE TABLE Emp_Trans (Emp_id money NOT NULL, Trans_date int NOT NULL, Trans_id int NOT NULL, Time_in int, Posted bit NOT NULL DEFAULT 0, Remarks nvarchar(max), PRIMARY KEY (Emp_id, Trans_date, Trans_id)) " +
                    "INSERT INTO Employees (Emp_id, Name_a, Badge, Dur_id, Firm_id, UseOverTime) VALUES (1, N'أحمد', '10', 1, 1, 'True') " +
                    "INSERT INTO Employees (Emp_id, Name_a, Badge, Dur_id, Firm_id, UseOverTime) VALUES (2, 'Sara', '20', 2, 2, 'False')");
            }
        }

        readonly string db;
        public SqlServerTests(Database d) { db = d.Name; }

        // the form T11_AdoDB.SaveConnectionToINI writes
        static SqlConnection Connect(string database, string password = null, string more = "")
        {
            string port = Environment.GetEnvironmentVariable("SQLSERVER_PORT") ?? "14330";
            password = password ?? "Standin.1";
            var c = new SqlConnection("data source=127.0.0.1," + port + ";initial catalog=" + database + ";persist security info=False;Password=" + password + ";User ID=sa;packet size=4096" + more);
            c.Open();
            return c;
        }

        static int Exec(SqlConnection c, string sql)
        {
            using (c) using (var cmd = new SqlCommand(sql, c)) return cmd.ExecuteNonQuery();
        }

        object Scalar(string sql)
        {
            using (var c = Connect(db)) using (var cmd = new SqlCommand(sql, c)) return cmd.ExecuteScalar();
        }

        DataTable Table(string sql)
        {
            var ds = new DataSet();
            using (var c = Connect(db)) new SqlDataAdapter(sql, c).Fill(ds, "t");
            return ds.Tables[0];
        }

        static int ErrorOf(Action a) => Assert.Throws<SqlException>(a).Number;

        [Fact]
        public void Login_OpensTheCatalogNamed_AndRefusesWhatItCannotServe()
        {
            using (var c = Connect(db)) Assert.Equal(db, c.Database);
            Assert.Equal(4060, ErrorOf(() => Connect("NoSuchDb", null, ";ConnectRetryCount=0").Dispose())); // 4060 is retried after 10 s otherwise
            Assert.Equal(18456, ErrorOf(() => Connect(db, "wrong").Dispose()));
        }

        [Fact]
        public void CreateDatabase_IsListedInSysDatabases_AndTakesItsCollation()
        {
            string name = db + "b";
            Exec(Connect("master"), "CREATE DATABASE [" + name + "]");
            using (var c = Connect("master"))
            using (var cmd = new SqlCommand("SELECT name FROM sys.databases WHERE name = @n", c))
            {
                cmd.Parameters.AddWithValue("@n", name);
                Assert.Equal(name, cmd.ExecuteScalar());
            }
            Assert.Equal(1801, ErrorOf(() => Exec(Connect("master"), "CREATE DATABASE [" + name + "]")));
            Exec(Connect(name), "ALTER DATABASE [" + name + "] COLLATE Arabic_CI_AI;");
        }

        [Fact]
        public void ColumnTypes_ComeBackAsWrittenByLiteralsAndByParameters()
        {
            Exec(Connect(db), "CREATE TABLE Types (I int NOT NULL, S smallint, L bigint, B bit NOT NULL, M money, F float, N nvarchar(50), T ntext, D datetime, V varbinary(max), C numeric(9,2))");
            Exec(Connect(db), "INSERT INTO Types VALUES (1, 2, 3000000000, 1, 12.5, 1.25, N'نص', 'long text', '2020-01-02 03:04:05', 0x0102, 7.25)");
            using (var c = Connect(db))
            using (var cmd = new SqlCommand("INSERT INTO Types (I, S, L, B, M, F, N, T, D, V, C) VALUES (@I, @S, @L, @B, @M, @F, @N, @T, @D, @V, @C)", c))
            {
                var values = new object[] { 1, (short)2, 3000000000L, true, 12.5m, 1.25, "نص", "long text", new DateTime(2020, 1, 2, 3, 4, 5), new byte[] { 1, 2 }, 7.25m };
                for (int i = 0; i < values.Length; i++) cmd.Parameters.AddWithValue("@" + "ISLBMFNTDVC"[i], values[i]);
                Assert.Equal(1, cmd.ExecuteNonQuery());
            }
            Exec(Connect(db), "INSERT INTO Types (I, B) VALUES (3, 0)");
            var t = Table("SELECT * FROM Types ORDER BY I");
            var types = new[] { typeof(int), typeof(short), typeof(long), typeof(bool), typeof(decimal), typeof(double), typeof(string), typeof(string), typeof(DateTime), typeof(byte[]), typeof(decimal) };
            for (int i = 0; i < types.Length; i++) Assert.Equal(types[i], t.Columns[i].DataType);
            for (int r = 0; r < 2; r++)
            {
                Assert.Equal(new object[] { 1, (short)2, 3000000000L, true, 12.5m, 1.25, "نص", "long text", new DateTime(2020, 1, 2, 3, 4, 5) }, new ArraySegment<object>(t.Rows[r].ItemArray, 0, 9));
                Assert.Equal(new byte[] { 1, 2 }, t.Rows[r]["V"]);
                Assert.Equal(7.25m, t.Rows[r]["C"]);
            }
            Assert.Equal(DBNull.Value, t.Rows[2]["M"]);
        }

        [Fact]
        public void CommandBuilder_UpdatesAndInsertsTheRowsOfAnAdapter()
        {
            // as T11_AdoDB.OpenRecordSet_ and its callers do it
            using (var c = Connect(db))
            {
                var adapter = new SqlDataAdapter("Select * From Emp_Trans Where Emp_id = 1", c);
                var builder = new SqlCommandBuilder(adapter);
                adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                var ds = new DataSet();
                adapter.Fill(ds, "Emp_Trans");
                var t = ds.Tables[0];
                Assert.Equal(3, t.PrimaryKey.Length);
                var row = t.NewRow();
                row["Emp_id"] = 1m; row["Trans_date"] = 20200101; row["Trans_id"] = 1; row["Time_in"] = 480; row["Posted"] = false;
                t.Rows.Add(row);
                Assert.Equal(1, adapter.Update(ds, "Emp_Trans"));
                t.Rows[0]["Time_in"] = 490;
                t.Rows[0]["Remarks"] = "late";
                Assert.Equal(1, adapter.Update(ds, "Emp_Trans"));
            }
            Assert.Equal(490, Scalar("SELECT Time_in FROM Emp_Trans WHERE Emp_id = 1 AND Remarks = 'late'"));
        }

        [Fact]
        public void TSql_Concatenation_IsNull_Top_AndConvert()
        {
            // Permissions_List.aspx.vb's time column
            Assert.Equal("8:05", Scalar("Select CONVERT(VARCHAR,[Time_in] / 60) + ':' + RIGHT('00' + CONVERT(VARCHAR,[Time_in] % 60),2) As TimeIN From (Select 485 As Time_in) As x"));
            Assert.Equal(11, Scalar("Select Badge + 1 From Employees Where Emp_id = 1"));
            Assert.Equal(7, Scalar("Select (5 + CASE WHEN Emp_id = 1 THEN 2 ELSE 3 END) From Employees Where Emp_id = 1"));
            Assert.Equal(0, Scalar("Select ISNULL(Max(Dur_id), 0) From Employees Where Emp_id = 99"));
            Assert.Equal("Sara", Scalar("select top 1 Name_a from Employees order by Emp_id desc"));
            Assert.Equal(2m, Scalar("Select Max (Emp_id) As The_Max_Value From Employees"));
        }

        [Fact]
        public void UpdateFromJoin_AndDeleteFromJoin_TouchTheJoinedRowsOnly()
        {
            Exec(Connect(db), "CREATE TABLE Emp_Days (Emp_id money, nDate int, Posted bit NOT NULL DEFAULT 0) " +
                "INSERT INTO Emp_Days VALUES (1, 20200101, 1) INSERT INTO Emp_Days VALUES (2, 20200101, 1)");
            // PostTrans_Cancel.aspx.vb's two statements
            Assert.Equal(1, Exec(Connect(db), "Update Emp_Days Set Emp_Days.Posted=0 From Emp_Days Inner Join Employees On Emp_Days.Emp_id = Employees.Emp_id  Where Employees.Firm_id = 1"));
            Assert.Equal(1, Scalar("Select Count (*) From Emp_Days Where Posted = 1"));
            Assert.Equal(1, Exec(Connect(db), "Delete Emp_Days From Emp_Days Inner Join Employees On Emp_Days.Emp_id = Employees.Emp_id Where Employees.Firm_id = 2"));
            Assert.Equal(1m, Scalar("Select Emp_id From Emp_Days"));
        }

        [Fact]
        public void TextComparison_IgnoresCaseAndArabicAccents()
        {
            Assert.Equal(1m, Scalar("Select Emp_id From Employees Where Name_a = 'احمد'"));
            Assert.Equal(2m, Scalar("Select Emp_id From Employees Where Name_a Like 'SAR%'"));
            using (var c = Connect(db))
            using (var cmd = new SqlCommand("Select Emp_id From Employees Where Name_a = @n", c))
            {
                cmd.Parameters.AddWithValue("@n", "sara ");
                Assert.Equal(2m, cmd.ExecuteScalar());
            }
        }

        [Fact]
        public void ImplicitConversions_AsSqlServerMakesThem()
        {
            Assert.Equal(true, Scalar("Select UseOverTime From Employees Where Emp_id = '1'"));
            Exec(Connect(db), "Update Employees Set Dur_id = '' Where Emp_id = 2");
            Assert.Equal((short)0, Scalar("Select Dur_id From Employees Where Emp_id = 2"));
            Assert.Equal(245, ErrorOf(() => Exec(Connect(db), "Update Employees Set Dur_id = 'x' Where Emp_id = 2")));
        }

        [Theory]
        [InlineData("Selec * From Employees", 102)]
        [InlineData("Select * From Employees Where Badge=\"10\"", 207)]  // a double-quoted name is a column
        [InlineData("Select * From Employees Where Emp_id = :Emp_id", 102)]
        [InlineData("Select * From NoSuchTable", 208)]
        [InlineData("Insert Into Employees (Emp_id) Values (1)", 2627)]
        public void BadStatements_RaiseSqlException(string sql, int number)
        {
            Assert.Equal(number, ErrorOf(() => Exec(Connect(db), sql)));
        }
    }
}
