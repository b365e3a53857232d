using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Threading;
using Xunit;

namespace BxExportHistoricData.Tests
{
    /// <summary>
    /// Starts the SQL Server stand-in (bin/SqlServerStandIn.exe) on a free loopback port with an empty data folder
    /// and creates the databases BatchConfig and BDE with the scripts shipped in DataBase/Sql.
    /// </summary>
    public sealed class SqlServerFixture : IDisposable
    {
        private readonly Process _server;
        private readonly string _dataFolder;

        public int Port { get; }

        public SqlServerFixture()
        {
            string root = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(root, "BatchXpert.sln")))
                root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar));
            Root = root;

            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();

            _dataFolder = Path.Combine(Path.GetTempPath(), "bx-sql-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(_dataFolder);
            _server = Process.Start(new ProcessStartInfo("mono", string.Format("\"{0}\" {1} \"{2}\"", Path.Combine(root, "bin", "SqlServerStandIn.exe"), Port, _dataFolder))
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true
            });
            _server.OutputDataReceived += (s, e) => { };
            _server.ErrorDataReceived += (s, e) => { };
            _server.BeginOutputReadLine();
            _server.BeginErrorReadLine();
            try
            {
                WaitForServer();
                foreach (string catalog in new[] { "BatchConfig", "BDE" })
                    RunScript(Path.Combine(root, "005_SeldaRioBatchXpert", "src", "DataBase", "Sql", catalog + ".sql"));
            }
            catch
            {
                Dispose();
                throw;
            }
        }

        public string Root { get; }

        public string ConnectionString(string catalog)
        {
            return string.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=StandIn1;Pooling=false", Port, catalog);
        }

        /// <summary>Runs SQL on a database; the arguments are its parameters as name, value pairs.</summary>
        public void Execute(string catalog, string sql, params object[] parameters)
        {
            using (var con = new SqlConnection(ConnectionString(catalog)))
            using (var cmd = new SqlCommand(sql, con))
            {
                for (int i = 0; i < parameters.Length; i += 2)
                    cmd.Parameters.AddWithValue((string)parameters[i], parameters[i + 1]);
                con.Open();
                cmd.ExecuteNonQuery();
            }
        }

        public object Scalar(string catalog, string sql)
        {
            using (var con = new SqlConnection(ConnectionString(catalog)))
            using (var cmd = new SqlCommand(sql, con))
            {
                con.Open();
                return cmd.ExecuteScalar();
            }
        }

        /// <summary>Runs a script (batches separated by GO lines) on one connection, starting in master.</summary>
        private void RunScript(string path)
        {
            using (var con = new SqlConnection(ConnectionString("master")))
            {
                con.Open();
                foreach (string batch in Regex.Split(File.ReadAllText(path), @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
                {
                    if (batch.Trim().Length > 0)
                        new SqlCommand(batch, con).ExecuteNonQuery();
                }
            }
        }

        private void WaitForServer()
        {
            for (int i = 0; i < 100; i++)
            {
                try
                {
                    using (var client = new TcpClient())
                    {
                        client.Connect(IPAddress.Loopback, Port);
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

    [CollectionDefinition("SqlServer")]
    public class SqlServerCollection : ICollectionFixture<SqlServerFixture>
    {
    }
}
