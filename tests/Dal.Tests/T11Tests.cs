/*
 * Unit tests for the static helpers of CommonClass.T11 and two SQL builders on CommonClass. They
 * cover conversions from database values and text, SQL quoting and padding, token cutting, string
 * encryption and parameter inlining. The assembly attribute turns off parallel runs for the whole
 * Dal test assembly, because the INI and store tests here change shared static settings.
 */
using System;
using System.Data.SQLite;
using Xunit;
using T11 = Dal.CommonClass.T11;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Dal.Tests
{
    public class T11Tests
    {
        [Fact]
        public void ConversionsTakeDatabaseValuesAndText()
        {
            // Text is trimmed before it is parsed. DBNull and unparsable text both give 0, and a
            // boxed long converts as well.
            Assert.Equal(12, T11.AsIntegerF(" 12 "));
            Assert.Equal(0, T11.AsIntegerF(DBNull.Value));
            Assert.Equal(0, T11.AsIntegerF("abc"));
            Assert.Equal(7, T11.AsIntegerF(7L));
            Assert.Equal("", T11.AsstringF(DBNull.Value));
            Assert.Equal("", T11.AsstringF(null));
            Assert.Equal("2.5", T11.AsstringF(2.5m));
            // -1 and the text "True" count as true; "0" and DBNull count as false.
            Assert.True(T11.AsBooleanF(-1));
            Assert.True(T11.AsBooleanF("True"));
            Assert.False(T11.AsBooleanF("0"));
            Assert.False(T11.AsBooleanF(DBNull.Value));
            // Text converts to a decimal currency value.
            Assert.Equal(36.5m, T11.AscurrencyF("36.5"));
            Assert.Equal("12", "12".IntAsStrF());
        }

        [Fact]
        public void SqlTextHelpersQuoteAndPad()
        {
            // Embedded quotes are doubled and the result is wrapped in quotes. A null string,
            // called as an extension method, becomes an empty quoted literal.
            Assert.Equal("'O''Neil'", T11.QuotedStr("O'Neil"));
            Assert.Equal("''", ((string)null).QuotedStr());
            Assert.Equal("05", T11.Int2Str(5, 2));
            // DateToInt packs the date as yyyyMMdd. TimeToInts packs the time as HHmmss, so the
            // hour's leading zero drops: 07:08:09 gives 70809.
            Assert.Equal(20240305, T11.DateToInt(new DateTime(2024, 3, 5, 7, 8, 9)));
            Assert.Equal(70809, T11.TimeToInts(new DateTime(2024, 3, 5, 7, 8, 9)));
            // Returns the alias after As when there is one; otherwise it returns the column name
            // without its table prefix, brackets and trailing space.
            Assert.Equal("Company", T11.GetFiedName("d.[Company] "));
            Assert.Equal("N", T11.GetFiedName("Count(*) As N"));
        }

        [Fact]
        public void GetTokenCutsUpToTheDelimiterAndEmptiesTheRest()
        {
            // Each call returns the text before the delimiter and leaves the rest in the ref
            // argument. With no delimiter left it returns the whole remainder and empties it, and
            // on empty input it returns an empty string.
            string sql = "delete from A;delete from B";
            Assert.Equal("delete from A", T11.GetToken(ref sql, ";"));
            Assert.Equal("delete from B", sql);
            Assert.Equal("delete from B", T11.GetToken(ref sql, ";"));
            Assert.Equal("", sql);
            Assert.Equal("", T11.GetToken(ref sql, ";"));
        }

        [Fact]
        public void EncryptedSettingsDecryptBackAndPlainOnesPass()
        {
            string conn = "Data Source=srv;User ID=sa;pwd=p'w";
            string stored = T11.EncryptStr(conn);
            // The encrypted form must not show the user name in clear.
            Assert.DoesNotContain("sa", stored);
            Assert.Equal(conn, T11.DecryptStr(stored));
            // Text that is not in encrypted form comes back unchanged, so settings saved as plain
            // text are still read.
            Assert.Equal(@"C:\db\time.mdb", T11.DecryptStr(@"C:\db\time.mdb"));
        }

        [Fact]
        public void FillSQLStatementPairsFieldsWithValues()
        {
            // The two arrays are paired by position into a column list and a values list. Values
            // go in as given, so the caller supplies any quoting.
            string sql = "insert into HolidayPush " + CommonClass.FillSQLStatement(new[] { "ID", "Name" }, new[] { "3", "'Eid'" }, false);
            Assert.Equal("insert into HolidayPush (ID,Name) values (3,'Eid')", sql);
        }

        [Fact]
        public void GetSQLFromSQLliteInlinesParametersByNameIgnoringCase()
        {
            // As SMSDAL.Update names them: "@SMSId" in the parameters, "@smsid" in the text.
            SQLiteParameter[] ps = {
                new SQLiteParameter("@SMSId", 5),
                new SQLiteParameter("@Type", 253),
                new SQLiteParameter("@TypeName", "'x'") };
            // Names match without regard to case, and @typename is not cut short by the shorter
            // @type. A placeholder with no matching parameter, @other, stays as it is. Values are
            // inlined as text, so the string parameter carries its own quotes.
            string sql = CommonClass.GetSQLFromSQLlite("update SMS set Type=@type,Name=@typename where SMSId=@smsid and X=@other", ps);
            Assert.Equal("update SMS set Type=253,Name='x' where SMSId=5 and X=@other", sql);
        }
    }
}
