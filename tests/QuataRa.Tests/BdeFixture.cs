using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Threading;

namespace QuataRa.Tests
{
    /// <summary>
    /// Starts the SQL Server stand-in (bin/SqlServerStandIn.exe) on a free loopback port with an empty data folder and
    /// creates the BDE database with the script shipped in 005 DataBase/Sql.
    /// </summary>
    public sealed class BdeFixture : IDisposable
    {
        private readonly Process _server;
        private readonly string _dataFolder;

        public string Root { get; }
        public string ConnectionString { get; }

        public BdeFixture()
        {
            string root = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(root, "BatchXpert.sln")))
                root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar));
            Root = root;

            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();

            _dataFolder = Path.Combine(Path.GetTempPath(), "quatara-sql-" + Guid.NewGuid().ToString("N"));
            _server = Process.Start(new ProcessStartInfo("mono", string.Format("\"{0}\" {1} \"{2}\"", Path.Combine(root, "bin", "SqlServerStandIn.exe"), port, _dataFolder))
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true
            });
            _server.OutputDataReceived += (s, e) => { };
            _server.ErrorDataReceived += (s, e) => { };
            _server.BeginOutputReadLine();
            _server.BeginErrorReadLine();
            WaitForServer(port);

            ConnectionString = string.Format("Data Source=127.0.0.1,{0};Initial Catalog=BDE;User ID=sa;Password=StandIn1;Pooling=false", port);
            using (var con = new SqlConnection(ConnectionString.Replace("Catalog=BDE", "Catalog=master")))
            {
                con.Open();
                string script = File.ReadAllText(Path.Combine(root, "005_SeldaRioBatchXpert", "src", "DataBase", "Sql", "BDE.sql"));
                foreach (string batch in Regex.Split(script, @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
                    if (batch.Trim().Length > 0)
                        new SqlCommand(batch, con).ExecuteNonQuery();
            }
        }

        private static void WaitForServer(int port)
        {
            for (int i = 0; i < 100; i++)
            {
                try
                {
                    using (var client = new TcpClient())
                    {
                        client.Connect(IPAddress.Loopback, port);
                        return;
                    }
                }
                catch (SocketException)
                {
                    Thread.Sleep(100);
                }
            }
            throw new InvalidOperationException("the SQL Server stand-in did not start");
        }

        public void Dispose()
        {
            try
            {
                if (!_server.HasExited)
                    _server.Kill();
                _server.WaitForExit(5000);
            }
            finally
            {
                try { Directory.Delete(_dataFolder, true); } catch (IOException) { }
            }
        }
    }
}
