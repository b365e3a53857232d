using System;
using TestSupport;

namespace QuataRa.Tests
{
    /// <summary>
    /// Starts the SQL Server stand-in (bin/SqlServerStandIn.exe) on a free loopback port with an empty data folder and
    /// creates the BDE database with the script shipped in 005 DataBase/Sql.
    /// </summary>
    public sealed class BdeFixture : IDisposable
    {
        private readonly SqlStandIn _server = new SqlStandIn();

        public string Root => _server.Root;
        public string ConnectionString => _server.ConnectionString("BDE");

        public BdeFixture()
        {
            _server.CreateDatabases("BDE");
        }

        public void Dispose()
        {
            _server.Dispose();
        }
    }
}
