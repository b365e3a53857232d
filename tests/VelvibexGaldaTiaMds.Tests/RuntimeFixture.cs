/*
 * Sets up one runtime process per test class. It creates a temporary folder with a two-variable
 * project, picks a free loopback port, starts the process directly or through mono, and waits
 * until the port accepts a connection. Connect opens a module connection by name against the
 * project folder. Dispose ends the process and deletes the folder with everything the tests wrote.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Velvibex.GaldaTia.GpClientIntf;

namespace VelvibexGaldaTiaMds.Tests
{
    /// <summary>
    /// Starts the SCADA runtime stand-in (Gp8Komm.exe) on a free loopback port with a small project of its own and
    /// stops it after the tests; Connect gives a module's interface to it.
    /// </summary>
    public class RuntimeFixture : IDisposable
    {
        readonly Process runtime;
        public string Folder { get; private set; }

        public RuntimeFixture()
        {
            Folder = Path.Combine(Path.GetTempPath(), "mdsrt" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Folder);
            string project = Path.Combine(Folder, "project.gpp");
            // Each line gives name, type and starting value; the tests expect Temp to start at 1.5
            // and Level at 2.
            File.WriteAllLines(project, new[] { "Plant:Temp double 1.5", "Plant:Level int 2" });
            // Binding to port 0 lets the system pick a free port, which is read and then released
            // for the runtime to use.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            // The port goes into this process's environment as well as onto the runtime's command
            // line.
            Environment.SetEnvironmentVariable("GALDATIA_PORT", port.ToString());
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Gp8Komm.exe");
            bool mono = Type.GetType("Mono.Runtime") != null;
            // Under Mono the executable's path is passed as the first argument to the mono host.
            runtime = Process.Start(new ProcessStartInfo(mono ? "mono" : exe, (mono ? "\"" + exe + "\" " : "") + "\"" + project + "\" /PORT=" + port) { UseShellExecute = false });
            // Tries to connect up to 100 times, 100 ms apart (about 10 s), and returns at the
            // first success.
            for (int i = 0; i < 100; i++)
            {
                try { using (var client = new TcpClient()) { client.Connect(IPAddress.Loopback, port); return; } }
                catch (SocketException) { Thread.Sleep(100); }
            }
            throw new InvalidOperationException("The runtime stand-in did not start.");
        }

        public ApplicationIntf Connect(string module)
        {
            var gp = new ApplicationIntf();
            gp.ConnectToGp("test /N=\"" + module + "\" /P=\"" + Folder + "\"");
            return gp;
        }

        public void Dispose()
        {
            // The process is killed only if it is still running. The wait of up to 5 s lets it
            // exit before the folder is deleted recursively.
            if (!runtime.HasExited) runtime.Kill();
            runtime.WaitForExit(5000);
            runtime.Dispose();
            Directory.Delete(Folder, true);
        }
    }
}
