// Stand-in for the SCADA runtime's client API: a module's connection to the runtime. The variables live in the
// runtime stand-in (Gp8Komm.exe), reached on 127.0.0.1 at the port of GALDATIA_PORT (default 47800), so that one
// module's write is every subscribed module's OnValue. ConfigPath and ModuleName come from the command line
// (/P="folder" /N="name"), else from GALDATIA_CONFIGPATH / GALDATIA_MODULE, else from the runtime (the module's
// folder under the project's data folder) and the program's file name.
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Velvibex.GaldaTia.Tools;
using Velvibex.GaldaTia.Types;

namespace Velvibex.GaldaTia.GpClientIntf
{
    public class ApplicationIntf
    {
        internal static readonly object Sync = new object();
        private GpConnection connection;

        public ApplicationIntf() { Groups = new ItemGroupCollection(this); }

        public ItemGroupCollection Groups { get; private set; }
        /// <summary>The module's configuration folder, ending in a path separator.</summary>
        public string ConfigPath { get; private set; }
        public string ModuleName { get; private set; }
        /// <summary>Rights bits of the logged-in user for this module (all bits when the project has no GpUsers.XML).</summary>
        public uint ModuleRights { get; private set; }

        public event EventHandler OnBringToFront;
        public event EventHandler OnUserLogin;

        public void ConnectToGp() { ConnectToGp(Environment.CommandLine); }

        public void ConnectToGp(string commandLine)
        {
            if (IsConnected()) return;
            ModuleName = Switch(commandLine, "N") ?? Environment.GetEnvironmentVariable("GALDATIA_MODULE")
                ?? Path.GetFileNameWithoutExtension((Assembly.GetEntryAssembly() ?? Assembly.GetExecutingAssembly()).Location);
            connection = new GpConnection(this);
            connection.Open(Wire.Port());
            string[] reply = connection.Call("H", ModuleName);
            string path = Switch(commandLine, "P") ?? Environment.GetEnvironmentVariable("GALDATIA_CONFIGPATH") ?? reply[1];
            if (!path.EndsWith("\\") && !path.EndsWith("/"))
                path += path.Contains("\\") && !path.Contains("/") ? "\\" : Path.DirectorySeparatorChar.ToString();
            ConfigPath = path;
            ModuleRights = uint.Parse(reply[2]);
            foreach (ValueItem item in AllItems()) Register(item);
        }

        public void DisconnectFromGp()
        {
            if (connection == null) return;
            connection.Close();
            connection = null;
            foreach (ValueItem item in AllItems()) { item.Pending = false; item.State = ItemState.NoValue; }
        }

        public bool IsConnected() { return connection != null && connection.IsOpen; }

        public void Log(string text, int level)
        {
            if (IsConnected()) connection.Send("L", level.ToString(), ModuleName + ": " + text);
            else Trace.WriteLine(level + " " + text);
        }

        public void Log(string text, MessageLevel level) { Log(text, (int)level); }

        public void Log(string text, GpMessageLevels level) { Log(text, (int)level); }

        /// <summary>The stand-in holds no licences: every check is refused.</summary>
        public bool CheckLicence(int licence, int option)
        {
            Log("Licence " + licence + "/" + option + " refused: the runtime stand-in holds no licences.", 17);
            return false;
        }

        public void ShowLoginDialog(IWin32Window owner)
        {
            using (var dialog = new LoginDialog())
            {
                if (dialog.ShowDialog(owner) != DialogResult.OK) return;
                string[] reply = Connection.Call("LI", dialog.UserName, dialog.Password);
                ModuleRights = uint.Parse(reply[2]);
                if (reply[1] != "1") MessageBox.Show(owner, "Login failed: unknown user or wrong password.", "Login");
            }
        }

        public void Logoff() { ModuleRights = uint.Parse(Connection.Call("LO")[1]); }

        public ItemGroup GetGroupByName(string groupName)
        {
            lock (Sync) return Groups.FirstOrDefault(g => string.Equals(g.GroupName, groupName, StringComparison.OrdinalIgnoreCase));
        }

        public ValueItem GetItemByNames(string groupName, string itemName)
        {
            ItemGroup group = GetGroupByName(groupName);
            if (group == null) return null;
            lock (Sync) return group.Items.FirstOrDefault(i => string.Equals(i.ItemName, itemName, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>The item of this interface for the runtime variable, made (with its group) when there is none yet.</summary>
        public ValueItem GetItemByNameGp(string groupName, string itemName)
        {
            ValueItem item = GetItemByNames(groupName, itemName);
            if (item != null) return item;
            ItemGroup group = GetGroupByName(groupName);
            if (group == null) { group = new ItemGroup { GroupName = groupName }; Groups.Add(group); }
            item = new ValueItem { ItemName = itemName };
            group.Items.Add(item);
            return item;
        }

        /// <summary>"group:name".</summary>
        public ValueItem GetItemByNameGp(string groupAndItemName)
        {
            int colon = groupAndItemName.IndexOf(':');
            if (colon < 0) throw new ArgumentException("Expected \"group:name\": " + groupAndItemName);
            return GetItemByNameGp(groupAndItemName.Substring(0, colon), groupAndItemName.Substring(colon + 1));
        }

        public bool VariableExists(string groupName, string itemName)
        {
            return Connection.Call("X", groupName + ":" + itemName)[1] == "1";
        }

        /// <summary>Tables "Group" (name) and "Item" (group, name, datatype 0 bool/1 int/2 double/3 string/4 bytes, refreshintv).</summary>
        public DataSet GetGroupItemsDataSet()
        {
            string[] reply = Connection.Call("G");
            var set = new DataSet("GroupItems");
            DataTable groups = set.Tables.Add("Group");
            groups.Columns.Add("name");
            DataTable items = set.Tables.Add("Item");
            foreach (string column in new[] { "group", "name", "datatype", "refreshintv" }) items.Columns.Add(column);
            for (int i = 1; i + 1 < reply.Length; i += 2)
            {
                int colon = reply[i].IndexOf(':');
                string group = reply[i].Substring(0, colon);
                if (groups.Select("name = '" + group.Replace("'", "''") + "'").Length == 0) groups.Rows.Add(group);
                items.Rows.Add(group, reply[i].Substring(colon + 1), reply[i + 1], "0");
            }
            return set;
        }

        /// <summary>Table "Module": name, type, id, dir, isvisible, from the project's GpMainPj.XML.</summary>
        public DataSet GetModuleItemsDataSet()
        {
            string[] reply = Connection.Call("M");
            var set = new DataSet("ModuleItems");
            DataTable modules = set.Tables.Add("Module");
            foreach (string column in new[] { "name", "type", "id", "dir", "isvisible" }) modules.Columns.Add(column);
            for (int i = 1; i + 4 < reply.Length; i += 5) modules.Rows.Add(reply[i], reply[i + 1], reply[i + 2], reply[i + 3], reply[i + 4]);
            return set;
        }

        /// <summary>Moves the module's command channel (variables "command" and "status") from one group to another.</summary>
        public void UseCommandGroup(string oldGroup, string newGroup) { Connection.Call("C", oldGroup, newGroup); }

        private GpConnection Connection
        {
            get
            {
                if (!IsConnected()) throw new InvalidOperationException("Not connected to the GaldaTia runtime.");
                return connection;
            }
        }

        private static string Switch(string commandLine, string name)
        {
            Match m = Regex.Match(commandLine ?? "", "/" + name + "=(\"([^\"]*)\"|(\\S+))", RegexOptions.IgnoreCase);
            return m.Success ? (m.Groups[2].Success ? m.Groups[2].Value : m.Groups[3].Value) : null;
        }

        private List<ValueItem> AllItems()
        {
            lock (Sync) return Groups.SelectMany(g => g.Items).ToList();
        }

        private List<ValueItem> ItemsOf(string key)
        {
            return AllItems().Where(i => string.Equals(i.Key, key, StringComparison.OrdinalIgnoreCase)).ToList();
        }

        /// <summary>Registers the item with the runtime (or ends that on mode None); the runtime answers with "I".</summary>
        internal void Register(ValueItem item)
        {
            if (!IsConnected()) return;
            if (item.Mode == ItemMode.None) { Unregister(item); return; }
            item.Pending = true;
            bool subscribe = ItemsOf(item.Key).Any(i => i.Mode != ItemMode.None && (i.Mode & ItemMode.SubOnChange) != 0);
            connection.Send("S", item.Key, subscribe ? "1" : "0");
        }

        internal void Unregister(ValueItem item)
        {
            item.Pending = false;
            item.SetState(ItemState.NoValue);
            if (!IsConnected()) return;
            if (!ItemsOf(item.Key).Any(i => i != item && (i.Mode & ItemMode.SubOnChange) != 0)) connection.Send("U", item.Key);
        }

        internal void Write(ValueItem item, object value)
        {
            if (!IsConnected()) return;
            string[] typed = Wire.Encode(value);
            connection.Send("W", item.Key, typed[0], typed[1]);
        }

        /// <summary>Runs on the event thread for each message the runtime pushed.</summary>
        internal void Dispatch(string[] m)
        {
            switch (m[0])
            {
                case "I":
                case "V":
                    object value = Wire.Decode(m[2], m[3]);
                    var changed = new DateTime(long.Parse(m[4]), DateTimeKind.Local);
                    foreach (ValueItem item in ItemsOf(m[1]))
                    {
                        bool subscribed = (item.Mode & ItemMode.SubOnChange) != 0;
                        if (m[0] == "I" ? !item.Pending : (!subscribed || item.Pending)) continue;
                        item.Pending = false;
                        ItemState state = ItemState.Wom | (subscribed ? ItemState.OnChange : 0) | (m[2] != "n" ? ItemState.ContainsValue : 0);
                        item.Update(value, changed, state, subscribed && m[2] != "n");
                    }
                    break;
                case "E":
                    Log("Write to " + m[1] + " refused: " + m[2], 17);
                    foreach (ValueItem item in ItemsOf(m[1]))
                    {
                        item.SetState(item.State | ItemState.Invalid);
                        item.RaiseError();
                        item.Group.RaiseError();
                    }
                    break;
                case "F":
                    if (OnBringToFront != null) OnBringToFront(this, EventArgs.Empty);
                    break;
                case "UR":
                    ModuleRights = uint.Parse(m[1]);
                    if (OnUserLogin != null) OnUserLogin(this, EventArgs.Empty);
                    break;
                case "lost":
                    foreach (ValueItem item in AllItems()) { item.Pending = false; item.SetState(ItemState.BadNotConnected); item.RaiseError(); }
                    foreach (ItemGroup group in Groups.ToList()) group.RaiseError();
                    break;
            }
        }
    }
}
