using TestSupport;
using Xunit;

namespace BxExportHistoricData.Tests
{
    /// <summary>
    /// Starts the SQL Server stand-in (bin/SqlServerStandIn.exe) on a free loopback port with an empty data folder
    /// and creates the databases BatchConfig and BDE with the scripts shipped in DataBase/Sql.
    /// </summary>
    public sealed class SqlServerFixture : SqlStandIn
    {
        public SqlServerFixture()
        {
            try
            {
                CreateDatabases("BatchConfig", "BDE");
            }
            catch
            {
                Dispose();
                throw;
            }
        }
    }

    [CollectionDefinition("SqlServer")]
    public class SqlServerCollection : ICollectionFixture<SqlServerFixture>
    {
    }
}
