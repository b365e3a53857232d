using System.Data.SqlClient;
using System.IO;
using SeldaRio.SQL;
using Xunit;

namespace SeldaRio.BatchXpert.DataBase.Tests
{
    [Collection("SqlServer")]
    public class SqlToolsTests
    {
        private readonly SqlServerFixture _sql;

        public SqlToolsTests(SqlServerFixture sql)
        {
            _sql = sql;
        }

        [Fact]
        public void SQLTools_CreatesBacksUpRestoresAndDropsADatabase()
        {
            string con = _sql.ConnectionString("ToolsTest");
            string backup = Path.Combine(Path.GetTempPath(), "ToolsTest-" + System.Guid.NewGuid().ToString("N") + ".bak");
            try
            {
                SQLTools.CreateDatabase(con);
                _sql.Execute("ToolsTest", "CREATE TABLE T (NO int)");
                _sql.Execute("ToolsTest", "INSERT INTO T (NO) VALUES (1)");
                SQLTools.BackupDatabaseToFile(con, backup);
                _sql.Execute("ToolsTest", "DELETE FROM T");

                SQLTools.RestoreDatabaseFromFile(con, backup);

                Assert.Equal(1, System.Convert.ToInt32(_sql.Scalar("ToolsTest", "SELECT COUNT(*) FROM T")));
                Assert.Equal(SQLTools.DatabaseState.Intact, SQLTools.GetDatabaseState(con));
                Assert.True(SQLTools.GetVersionFromServer(con).Major > 0);
                SQLTools.DropDatabase(new SqlConnection(con));
                Assert.False(SQLTools.DatabaseExists(con));
                Assert.Equal(SQLTools.DatabaseState.NotExisting, SQLTools.GetDatabaseState(con));
            }
            finally
            {
                File.Delete(backup);
            }
        }

        [Fact]
        public void SQLTools_ShrinkDatabaseGivesBackTheSpaceOfDeletedRows()
        {
            string con = _sql.ConnectionString("ShrinkTest");
            SQLTools.CreateDatabase(con);
            _sql.Execute("ShrinkTest", "CREATE TABLE T (TXT nvarchar(max))");
            _sql.Execute("ShrinkTest", "INSERT INTO T (TXT) VALUES (@t)", "@t", new string('x', 4000));
            for (int i = 0; i < 8; i++) _sql.Execute("ShrinkTest", "INSERT INTO T (TXT) SELECT TXT FROM T");
            _sql.Execute("ShrinkTest", "DELETE FROM T");
            string before = SQLTools.GetDatabaseSize(con);

            SQLTools.ShrinkDatabase(con);

            Assert.True(double.Parse(SQLTools.GetDatabaseSize(con).Split(' ')[0], System.Globalization.CultureInfo.InvariantCulture) <
                        double.Parse(before.Split(' ')[0], System.Globalization.CultureInfo.InvariantCulture), before + " stayed");
            SQLTools.DropDatabase(new SqlConnection(con));
        }
    }
}
