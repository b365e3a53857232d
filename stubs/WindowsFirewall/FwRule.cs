// Windows firewall stand-in: HNetCfg.FWRule, one firewall rule (INetFwRule), with the members the suite sets
// and reads. A rule that belongs to the policy's list writes the list back when one of its values changes.
using System.Runtime.InteropServices;
using System.Xml.Serialization;

namespace WindowsFirewall
{
    [ProgId("HNetCfg.FWRule")]
    public class FwRule
    {
        private string _Name;
        private string _Description;
        private string _Grouping;
        private int _Protocol = 256;
        private string _LocalPorts = "*";
        private string _IcmpTypesAndCodes;
        private int _Direction = 1;
        private int _Action = 1;
        private bool _Enabled;

        [XmlIgnore]
        internal FirewallStore Store;

        public string Name { get { return _Name; } set { _Name = value; Changed(); } }
        public string Description { get { return _Description; } set { _Description = value; Changed(); } }
        public string Grouping { get { return _Grouping; } set { _Grouping = value; Changed(); } }
        /// <summary>NET_FW_IP_PROTOCOL: 6 TCP, 17 UDP, 1 ICMPv4, 256 any.</summary>
        public int Protocol { get { return _Protocol; } set { _Protocol = value; Changed(); } }
        public string LocalPorts { get { return _LocalPorts; } set { _LocalPorts = value; Changed(); } }
        /// <summary>"type:code" pairs, e.g. "8:*" for echo requests.</summary>
        public string IcmpTypesAndCodes { get { return _IcmpTypesAndCodes; } set { _IcmpTypesAndCodes = value; Changed(); } }
        /// <summary>NET_FW_RULE_DIRECTION: 1 in, 2 out.</summary>
        public int Direction { get { return _Direction; } set { _Direction = value; Changed(); } }
        /// <summary>NET_FW_ACTION: 0 block, 1 allow.</summary>
        public int Action { get { return _Action; } set { _Action = value; Changed(); } }
        public bool Enabled { get { return _Enabled; } set { _Enabled = value; Changed(); } }

        private void Changed()
        {
            if (Store != null)
            {
                Store.Save();
            }
        }
    }
}
