// Stand-in for the SCADA runtime program (GpKomm/Gp8Komm): the launcher (016) starts it as
//   Gp8Komm.exe "<project.gpp>" [/S] [/AV] [/PORT=n]
// and ends it with Gp8Komm.exe /AN. The project file lists the variables (see Runtime.Seed); its folder is the
// data folder (GpMainPj.XML modules, GpUsers.XML users and rights, GpLog.txt). Port: /PORT=, else GALDATIA_PORT,
// else 47800.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using Velvibex.GaldaTia.GpClientIntf;

namespace Velvibex.GaldaTia.Runtime
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            string portArg = args.FirstOrDefault(a => a.StartsWith("/PORT=", StringComparison.OrdinalIgnoreCase));
            int port = portArg != null ? int.Parse(portArg.Substring(6)) : Wire.Port();
            if (args.Any(a => a.Equals("/AN", StringComparison.OrdinalIgnoreCase)))
            {
                // Asks the running runtime to end.
                try
                {
                    using (var client = new TcpClient())
                    {
                        client.Connect(IPAddress.Loopback, port);
                        var writer = new StreamWriter(client.GetStream()) { NewLine = "\n" };
                        writer.WriteLine("Q");
                        writer.Flush();
                        new StreamReader(client.GetStream()).ReadLine();
                    }
                    return 0;
                }
                catch (SocketException)
                {
                    Console.Error.WriteLine("No runtime answers on 127.0.0.1:" + port + ".");
                    return 1;
                }
            }
            string project = args.FirstOrDefault(a => !Regex.IsMatch(a, "^/(S|AV|PORT=\\d+)$", RegexOptions.IgnoreCase));
            if (project == null || !File.Exists(project))
            {
                Console.Error.WriteLine("Usage: Gp8Komm.exe <project.gpp> [/S] [/AV] [/PORT=n] | /AN  (project file not found: " + project + ")");
                return 2;
            }
            try
            {
                new Runtime(Path.GetFullPath(project)).Run(port);
                return 0;
            }
            catch (SocketException ex)
            {
                Console.Error.WriteLine("Cannot serve on 127.0.0.1:" + port + " (a runtime already running?): " + ex.Message);
                return 3;
            }
        }
    }
}
