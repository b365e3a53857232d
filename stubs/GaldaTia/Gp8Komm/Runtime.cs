// Stand-in for the SCADA runtime program: holds the project's variables in memory and serves them to the modules
// (the client API stand-in, Velvibex.GaldaTia.GpClientIntf) over loopback TCP. A write reaches every connection
// that subscribed the variable when the value changes. Variables written that the project file does not list are
// made with the written type.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml.Linq;
using Velvibex.GaldaTia.GpClientIntf;

namespace Velvibex.GaldaTia.Runtime
{
    internal class Runtime
    {
        private static readonly string[] TypeNames = { "bool", "int", "double", "string", "bytes" };

        private class Variable
        {
            public string Type;
            public object Value;
            public DateTime Changed = DateTime.Now;
        }

        private class Client
        {
            public StreamWriter Writer;
            public string Module = "";
            public readonly HashSet<string> Subscriptions = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

            public void Send(params string[] fields)
            {
                lock (this)
                {
                    try { Writer.WriteLine(Wire.Join(fields)); Writer.Flush(); }
                    catch (IOException) { }
                    catch (ObjectDisposedException) { }
                }
            }
        }

        private readonly Dictionary<string, Variable> variables = new Dictionary<string, Variable>(StringComparer.OrdinalIgnoreCase);
        private readonly List<Client> clients = new List<Client>();
        private readonly ManualResetEvent quit = new ManualResetEvent(false);
        private readonly string dataFolder;
        private string user;

        internal Runtime(string projectFile)
        {
            dataFolder = Path.GetDirectoryName(projectFile);
            Seed(projectFile);
        }

        /// <summary>
        /// The project file: one variable a line, "group:name type [value]", type bool, int, double, string or bytes
        /// (value in hex); '#' starts a comment line.
        /// </summary>
        private void Seed(string projectFile)
        {
            foreach (string raw in File.ReadAllLines(projectFile))
            {
                string line = raw.Trim();
                if (line.Length == 0 || line.StartsWith("#")) continue;
                string[] parts = line.Split(new[] { ' ', '\t' }, 3, StringSplitOptions.RemoveEmptyEntries);
                if (parts.Length < 2 || !parts[0].Contains(":") || !TypeNames.Contains(parts[1]))
                    throw new FormatException("Project file line not \"group:name type [value]\": " + raw);
                var variable = new Variable { Type = parts[1] };
                if (parts.Length == 3 || parts[1] == "string")
                    variable.Value = Convert(parts.Length == 3 ? parts[2] : "", parts[1]);
                variables[parts[0]] = variable;
            }
        }

        internal void Run(int port)
        {
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Log("0", "Runtime stand-in serving " + variables.Count + " variables of " + dataFolder + " on 127.0.0.1:" + port);
            new Thread(() =>
            {
                try
                {
                    while (true)
                    {
                        TcpClient tcp = listener.AcceptTcpClient();
                        new Thread(() => Serve(tcp)) { IsBackground = true }.Start();
                    }
                }
                catch (SocketException) { }
            }) { IsBackground = true }.Start();
            quit.WaitOne();
            listener.Stop();
            Log("0", "Runtime stand-in ended (/AN)");
        }

        private void Serve(TcpClient tcp)
        {
            var client = new Client { Writer = new StreamWriter(tcp.GetStream(), new UTF8Encoding(false)) { NewLine = "\n" } };
            lock (clients) clients.Add(client);
            try
            {
                var reader = new StreamReader(tcp.GetStream(), Encoding.UTF8);
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    try { Handle(client, Wire.Split(line)); }
                    catch (Exception ex) { Log("17", "Bad request \"" + line + "\": " + ex.Message); }
                }
            }
            catch (IOException) { }
            finally
            {
                lock (clients) clients.Remove(client);
                tcp.Close();
            }
        }

        private void Handle(Client client, string[] m)
        {
            switch (m[0])
            {
                case "H":
                    client.Module = m[1];
                    client.Send("R", ModuleFolder(m[1]), Rights(m[1]).ToString());
                    break;
                case "S":
                    lock (variables)
                    {
                        if (m[2] == "1") client.Subscriptions.Add(m[1]); else client.Subscriptions.Remove(m[1]);
                        client.Send(Message("I", m[1]));
                    }
                    break;
                case "U":
                    lock (variables) client.Subscriptions.Remove(m[1]);
                    break;
                case "W":
                    Write(client, m[1], Wire.Decode(m[2], m[3]));
                    break;
                case "L":
                    Log(m[1], m[2]);
                    break;
                case "X":
                    lock (variables) client.Send("R", variables.ContainsKey(m[1]) ? "1" : "0");
                    break;
                case "G":
                    var reply = new List<string> { "R" };
                    lock (variables)
                        foreach (var v in variables.OrderBy(v => v.Key))
                            reply.AddRange(new[] { v.Key, Array.IndexOf(TypeNames, v.Value.Type).ToString() });
                    client.Send(reply.ToArray());
                    break;
                case "M":
                    var modules = new List<string> { "R" };
                    foreach (XElement module in Modules())
                        modules.AddRange(new[] { (string)module.Attribute("name") ?? "", (string)module.Attribute("modtype") ?? "",
                            (string)module.Attribute("id") ?? "", (string)module.Attribute("dir") ?? "", (string)module.Attribute("isvisible") ?? "True" });
                    client.Send(modules.ToArray());
                    break;
                case "C":
                    lock (variables)
                    {
                        if (m[1] != "" && !m[1].Equals(m[2], StringComparison.OrdinalIgnoreCase))
                        {
                            variables.Remove(m[1] + ":command");
                            variables.Remove(m[1] + ":status");
                        }
                        foreach (string name in new[] { ":command", ":status" })
                            if (m[2] != "" && !variables.ContainsKey(m[2] + name)) variables[m[2] + name] = new Variable { Type = "string", Value = "" };
                    }
                    client.Send("R");
                    break;
                case "LI":
                    bool ok = CheckLogin(m[1], m[2]);
                    if (ok) user = m[1];
                    Log("0", ok ? "User " + m[1] + " logged in" : "Login of " + m[1] + " refused");
                    client.Send("R", ok ? "1" : "0", Rights(client.Module).ToString());
                    if (ok) UserChanged();
                    break;
                case "LO":
                    Log("0", "User " + user + " logged off");
                    user = null;
                    client.Send("R", Rights(client.Module).ToString());
                    UserChanged();
                    break;
                case "Q":
                    client.Send("R");
                    quit.Set();
                    break;
            }
        }

        /// <summary>"I"/"V" key type value ticks; type "n" when the variable has no value (yet).</summary>
        private string[] Message(string kind, string key)
        {
            Variable v;
            if (!variables.TryGetValue(key, out v) || v.Value == null) return new[] { kind, key, "n", "", DateTime.Now.Ticks.ToString() };
            string[] typed = Wire.Encode(v.Value);
            return new[] { kind, key, typed[0], typed[1], v.Changed.Ticks.ToString() };
        }

        private void Write(Client writer, string key, object value)
        {
            List<Client> targets;
            string[] message;
            lock (variables)
            {
                Variable v;
                if (!variables.TryGetValue(key, out v))
                    variables[key] = v = new Variable { Type = value is int ? "int" : value is double ? "double" : value is byte[] ? "bytes" : "string" };
                object converted;
                try { converted = Convert(value, v.Type); }
                catch (Exception ex) { writer.Send("E", key, ex.Message); return; }
                bool changed = converted is byte[] && v.Value is byte[] ? !((byte[])converted).SequenceEqual((byte[])v.Value) : !Equals(converted, v.Value);
                if (changed) { v.Value = converted; v.Changed = DateTime.Now; }
                message = Message("V", key);
                lock (clients) targets = changed ? clients.Where(c => c.Subscriptions.Contains(key)).ToList() : new List<Client>();
            }
            foreach (Client c in targets) c.Send(message);
            // Writing a module's name to $SystemCommands:ActivateModule brings that module to the front.
            if (key.Equals("$SystemCommands:ActivateModule", StringComparison.OrdinalIgnoreCase))
                lock (clients)
                    foreach (Client c in clients.Where(c => c.Module.Equals(value as string ?? "", StringComparison.OrdinalIgnoreCase)))
                        c.Send("F");
        }

        private static object Convert(object value, string type)
        {
            if (value == null) throw new ArgumentException("no value");
            CultureInfo inv = CultureInfo.InvariantCulture;
            switch (type)
            {
                case "bool":
                    string s = value as string;
                    return (s != null ? (s.Trim() == "1" || s.Trim().Equals("true", StringComparison.OrdinalIgnoreCase)) : System.Convert.ToDouble(value, inv) != 0) ? 1 : 0;
                case "int": return System.Convert.ToInt32(value, inv);
                case "double": return System.Convert.ToDouble(value, inv);
                case "bytes":
                    if (value is byte[]) return value;
                    return Wire.Decode("b", ((string)value).Trim());
                default:
                    return value is byte[] ? BitConverter.ToString((byte[])value).Replace("-", "") : System.Convert.ToString(value, inv);
            }
        }

        private void UserChanged()
        {
            lock (clients)
                foreach (Client c in clients) c.Send("UR", Rights(c.Module).ToString());
        }

        private IEnumerable<XElement> Modules()
        {
            string file = Path.Combine(dataFolder, "GpMainPj.XML");
            return File.Exists(file) ? XDocument.Load(file).Root.Elements("module") : Enumerable.Empty<XElement>();
        }

        /// <summary>The module's folder: its "dir" in GpMainPj.XML, else its name, under the data folder.</summary>
        private string ModuleFolder(string module)
        {
            XElement entry = Modules().FirstOrDefault(e => module.Equals((string)e.Attribute("name"), StringComparison.OrdinalIgnoreCase));
            string folder = Path.Combine(dataFolder, (string)entry?.Attribute("dir") ?? module);
            Directory.CreateDirectory(folder);
            return folder + Path.DirectorySeparatorChar;
        }

        private XDocument Users()
        {
            string file = Path.Combine(dataFolder, "GpUsers.XML");
            return File.Exists(file) ? XDocument.Load(file) : null;
        }

        private bool CheckLogin(string name, string password)
        {
            XDocument users = Users();
            return users == null || users.Root.Elements("user").Any(u =>
                name.Equals((string)u.Attribute("name"), StringComparison.OrdinalIgnoreCase) && password == (string)u.Attribute("password"));
        }

        /// <summary>
        /// All bits without GpUsers.XML; else the OR of the "flags" of the logged-in user's roles for the module's id
        /// (GpMainPj.XML module/@id = role/rights/@object).
        /// </summary>
        private uint Rights(string module)
        {
            XDocument users = Users();
            if (users == null) return uint.MaxValue;
            if (user == null) return 0;
            string moduleId = (string)Modules().FirstOrDefault(e => module.Equals((string)e.Attribute("name"), StringComparison.OrdinalIgnoreCase))?.Attribute("id");
            string userId = (string)users.Root.Elements("user").FirstOrDefault(u => user.Equals((string)u.Attribute("name"), StringComparison.OrdinalIgnoreCase))?.Attribute("id");
            uint rights = 0;
            foreach (XElement role in users.Root.Elements("role").Where(r => r.Elements("userref").Any(u => (string)u.Attribute("user") == userId)))
                foreach (XElement right in role.Elements("rights").Where(r => (string)r.Attribute("object") == moduleId))
                    rights |= unchecked((uint)int.Parse((string)right.Attribute("flags")));
            return rights;
        }

        private void Log(string level, string text)
        {
            string line = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture) + " [" + level + "] " + text;
            lock (quit)
            {
                Console.WriteLine(line);
                try { File.AppendAllText(Path.Combine(dataFolder, "GpLog.txt"), line + Environment.NewLine); }
                catch (IOException) { }
            }
        }
    }
}
