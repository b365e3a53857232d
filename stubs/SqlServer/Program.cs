// SQL Server stand-in: start-up. Usage: SqlServerStandIn.exe [port=1433] [data folder=data/sql] [script.sql ...]
// Listens on 127.0.0.1 only; one thread per client connection. Each script given (batches separated by GO lines,
// starting with CREATE DATABASE) is run once through SqlClient when its database does not exist yet.
using System;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Threading;

namespace SqlServerStandIn
{
    static class Program
    {
        static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 1433;
            string folder = args.Length > 1 ? args[1] : "data/sql";
            Catalog.Load(folder);
            Functions.Register();
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            port = ((IPEndPoint)listener.LocalEndpoint).Port;
            Console.WriteLine($"SQL Server stand-in listening on 127.0.0.1:{port}, databases in {Catalog.DataFolder}");
            new Thread(() =>
            {
                while (true)
                {
                    var client = listener.AcceptTcpClient();
                    client.NoDelay = true;
                    new Thread(() => new Session(client).Run()) { IsBackground = true }.Start();
                }
            }) { IsBackground = true }.Start();
            foreach (var script in args.Skip(2))
                CreateDatabase(port, script);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        static void CreateDatabase(int port, string script)
        {
            string text = File.ReadAllText(script);
            var name = Regex.Match(text, @"CREATE\s+DATABASE\s+\[?(\w+)", RegexOptions.IgnoreCase).Groups[1].Value;
            if (name.Length == 0 || Catalog.Find(name) != null) return;
            using (var con = new SqlConnection($"Data Source=127.0.0.1,{port};Initial Catalog=master;User ID=sa;Password=sa;Pooling=false"))
            {
                con.Open();
                foreach (var batch in Regex.Split(text, @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase).Where(b => b.Trim().Length > 0))
                    using (var cmd = new SqlCommand(batch, con)) cmd.ExecuteNonQuery();
            }
            Console.WriteLine($"created database {name} from {script}");
        }
    }
}
