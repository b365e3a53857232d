using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;

namespace GaldaTia.Tests
{
    /// <summary>
    /// Starts the SCADA runtime stand-in (Gp8Komm.exe) on a free loopback port with the variables of MsgArray.xml,
    /// points this process's client interface at it as module GpSqlMsgArrayR, and ends it with /AN after.
    /// </summary>
    public sealed class RuntimeFixture : IDisposable
    {
        private readonly Process process;
        private readonly string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Gp8Komm.exe");
        public readonly string DataFolder = Path.Combine(Path.GetTempPath(), "GaldaTia.Tests." + Guid.NewGuid().ToString("N"));
        public int Port { get; private set; }

        public RuntimeFixture()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            string moduleFolder = Path.Combine(DataFolder, "GpSqlMsgArrayR");
            Directory.CreateDirectory(moduleFolder);
            foreach (string file in new[] { "MsgArray.xml", "MsgArray.xsd" })
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file), Path.Combine(moduleFolder, file));
            string project = Path.Combine(DataFolder, "plant.gpp");
            File.WriteAllLines(project, new[] { "Msg:Door bool 0", "Msg:Faults int 0" });
            Environment.SetEnvironmentVariable("GALDATIA_PORT", Port.ToString());
            Environment.SetEnvironmentVariable("GALDATIA_MODULE", "GpSqlMsgArrayR");
            process = Start("\"" + project + "\" /PORT=" + Port, true);
            string line = process.StandardOutput.ReadLine();
            if (line == null || !line.Contains("serving"))
                throw new InvalidOperationException("The runtime stand-in did not start: " + process.StandardError.ReadToEnd());
        }

        private Process Start(string arguments, bool redirect)
        {
            bool mono = Type.GetType("Mono.Runtime") != null;
            return Process.Start(new ProcessStartInfo(mono ? "mono" : exe, mono ? "\"" + exe + "\" " + arguments : arguments)
            { UseShellExecute = false, RedirectStandardOutput = redirect, RedirectStandardError = redirect });
        }

        public void Dispose()
        {
            Start("/AN /PORT=" + Port, false).WaitForExit(10000);
            if (!process.WaitForExit(10000)) process.Kill();
            Directory.Delete(DataFolder, true);
        }
    }
}
