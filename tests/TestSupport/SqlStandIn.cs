using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Threading;

namespace TestSupport
{
    /// <summary>
    /// The SQL Server stand-in (bin/SqlServerStandIn.exe) started on a free loopback port with a data folder of its own;
    /// runs the schema scripts shipped in 005 DataBase/Sql and SQL for the fixtures, and stops it (deleting the folder)
    /// when disposed. A fixture derives from it (or holds one) and adds only its own data.
    /// </summary>
    public class SqlStandIn : IDisposable
    {
        private readonly Process _server;

        /// <summary>The folder that holds BatchXpert.sln.</summary>
        public string Root => _root;
        private static readonly string _root = FindRoot();

        public int Port { get; }
        /// <summary>The fixture's own folder (deleted when disposed) and the stand-in's data folder in it.</summary>
        public string Folder { get; }
        public string DataFolder { get; }

        /// <summary>Starts the stand-in on the folder (a new temporary one when null), or on a sub-folder of it, and
        /// waits until it listens.</summary>
        public SqlStandIn(string folder = null, string dataSubFolder = null)
        {
            Folder = folder ?? Path.Combine(Path.GetTempPath(), "bx-sql-" + Guid.NewGuid().ToString("N"));
            DataFolder = dataSubFolder == null ? Folder : Path.Combine(Folder, dataSubFolder);
            Directory.CreateDirectory(DataFolder);

            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();

            _server = Process.Start(new ProcessStartInfo("mono", string.Format("\"{0}\" {1} \"{2}\"", Path.Combine(_root, "bin", "SqlServerStandIn.exe"), Port, DataFolder))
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
            }
            catch
            {
                Dispose();
                throw;
            }
        }

        /// <summary>The shipped schema script of a database (BatchConfig, BDE, Material, ...).</summary>
        public static string SchemaScript(string catalog)
        {
            return Path.Combine(_root, "005_SeldaRioBatchXpert", "src", "DataBase", "Sql", catalog + ".sql");
        }

        /// <summary>Creates the databases with their shipped schema scripts.</summary>
        public void CreateDatabases(params string[] catalogs)
        {
            foreach (string catalog in catalogs)
                RunScript(SchemaScript(catalog));
        }

        /// <summary>Runs a script (batches separated by GO lines) on one connection, starting in the given database.</summary>
        public void RunScript(string path, string catalog = "master")
        {
            using (var con = new SqlConnection(ConnectionString(catalog)))
            {
                con.Open();
                foreach (string batch in Regex.Split(File.ReadAllText(path), @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
                {
                    if (batch.Trim().Length > 0)
                        using (var cmd = new SqlCommand(batch, con))
                            cmd.ExecuteNonQuery();
                }
            }
        }

        public virtual string ConnectionString(string catalog)
        {
            return string.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=StandIn1;Pooling=false", Port, catalog);
        }

        /// <summary>Runs SQL on a database; the arguments are its parameters as name, value pairs.</summary>
        public void Execute(string catalog, string sql, params object[] namesAndValues)
        {
            using (var con = new SqlConnection(ConnectionString(catalog)))
            using (var cmd = new SqlCommand(sql, con))
            {
                for (int i = 0; i < namesAndValues.Length; i += 2)
                    cmd.Parameters.AddWithValue((string)namesAndValues[i], namesAndValues[i + 1] ?? DBNull.Value);
                con.Open();
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>Runs SQL on a database with the values as @p0, @p1, ...; the first column of the first row.</summary>
        public object Scalar(string catalog, string sql, params object[] values)
        {
            using (var con = new SqlConnection(ConnectionString(catalog)))
            using (var cmd = new SqlCommand(sql, con))
            {
                for (int i = 0; i < values.Length; i++)
                    cmd.Parameters.AddWithValue("@p" + i, values[i] ?? DBNull.Value);
                con.Open();
                return cmd.ExecuteScalar();
            }
        }

        /// <summary>
        /// Writes BatchXpert.config into the installation folder with the connection string of each database (setting
        /// "&lt;catalog&gt;ConnectionString") and points BX_INSTALLATION_PATH of this process at the folder.
        /// </summary>
        public void WriteBatchXpertConfig(string installFolder, params string[] catalogs)
        {
            var settings = new System.Text.StringBuilder();
            foreach (string catalog in catalogs)
                settings.Append("<setting name=\"" + catalog + "ConnectionString\"><value>" + ConnectionString(catalog) + "</value></setting>");
            Directory.CreateDirectory(installFolder);
            File.WriteAllText(Path.Combine(installFolder, "BatchXpert.config"),
                "<?xml version=\"1.0\" encoding=\"utf-8\"?><configuration><applicationSettings><BatchXpert>" + settings +
                "</BatchXpert></applicationSettings></configuration>");
            Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", installFolder);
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

        private static string FindRoot()
        {
            string root = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(root, "BatchXpert.sln")))
                root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar));
            return root;
        }

        public virtual void Dispose()
        {
            try
            {
                if (!_server.HasExited)
                    _server.Kill();
                _server.WaitForExit(5000);
            }
            finally
            {
                try { Directory.Delete(Folder, true); } catch (IOException) { }
            }
        }
    }
}
