// Windows firewall stand-in: HNetCfg.FwPolicy2, the firewall's policy (on/off per network profile, the active
// profiles and the rule list). Everything is kept in one XML file: the file the environment variable
// WINDOWS_FIREWALL_STORE names, else WindowsFirewall/FirewallPolicy.xml in the user's local application data.
// Each instance reads the file anew, each change is written back at once.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Serialization;

namespace WindowsFirewall
{
    [ProgId("HNetCfg.FwPolicy2")]
    public class FwPolicy2
    {
        // NET_FW_PROFILE_TYPE2: domain 1, private 2, public 4.
        private const int ProfilePrivate = 2;

        private readonly FirewallStore _Store = FirewallStore.Load();

        /// <summary>The profiles of the networks this machine is connected to: its one network counts as private.</summary>
        public int CurrentProfileTypes
        {
            get { return ProfilePrivate; }
        }

        /// <summary>FirewallEnabled[profileType], read and written per profile.</summary>
        public ProfileSwitches FirewallEnabled
        {
            get { return new ProfileSwitches(_Store); }
        }

        public FwRules Rules
        {
            get { return new FwRules(_Store); }
        }
    }

    public class ProfileSwitches
    {
        private readonly FirewallStore _Store;

        internal ProfileSwitches(FirewallStore store)
        {
            _Store = store;
        }

        public bool this[int profileType]
        {
            get { return !_Store.ProfilesTurnedOff.Contains(profileType); }
            set
            {
                _Store.ProfilesTurnedOff.Remove(profileType);
                if (!value)
                {
                    _Store.ProfilesTurnedOff.Add(profileType);
                }
                _Store.Save();
            }
        }
    }

    /// <summary>INetFwRules: the rule list.</summary>
    public class FwRules : IEnumerable
    {
        private readonly FirewallStore _Store;

        internal FwRules(FirewallStore store)
        {
            _Store = store;
        }

        public int Count
        {
            get { return _Store.Rules.Count; }
        }

        public void Add(FwRule rule)
        {
            rule.Store = _Store;
            _Store.Rules.Add(rule);
            _Store.Save();
        }

        /// <summary>Removes the rules of that name; a name that is not there changes nothing.</summary>
        public void Remove(string name)
        {
            _Store.Rules.RemoveAll(r => string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase));
            _Store.Save();
        }

        /// <summary>The rule of that name; throws, as the firewall does, when there is none.</summary>
        public FwRule Item(string name)
        {
            FwRule rule = _Store.Rules.FirstOrDefault(r => string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase));
            if (rule == null)
            {
                throw new FileNotFoundException("The system cannot find the file specified. (Exception from HRESULT: 0x80070002)");
            }
            return rule;
        }

        public IEnumerator GetEnumerator()
        {
            return _Store.Rules.ToList().GetEnumerator();
        }
    }

    /// <summary>The stored state: the profiles turned off and the rules.</summary>
    public class FirewallStore
    {
        public List<int> ProfilesTurnedOff = new List<int>();
        public List<FwRule> Rules = new List<FwRule>();

        [XmlIgnore]
        public string FileName;

        public static string DefaultFileName()
        {
            string file = Environment.GetEnvironmentVariable("WINDOWS_FIREWALL_STORE");
            if (string.IsNullOrEmpty(file))
            {
                file = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WindowsFirewall", "FirewallPolicy.xml");
            }
            return file;
        }

        public static FirewallStore Load()
        {
            string file = DefaultFileName();
            FirewallStore store;
            if (File.Exists(file))
            {
                using (FileStream stream = File.OpenRead(file))
                {
                    store = (FirewallStore)new XmlSerializer(typeof(FirewallStore)).Deserialize(stream);
                }
            }
            else
            {
                store = new FirewallStore();
            }
            store.FileName = file;
            foreach (FwRule rule in store.Rules)
            {
                rule.Store = store;
            }
            return store;
        }

        public void Save()
        {
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(FileName)));
            using (FileStream stream = File.Create(FileName))
            {
                new XmlSerializer(typeof(FirewallStore)).Serialize(stream, this);
            }
        }
    }
}
