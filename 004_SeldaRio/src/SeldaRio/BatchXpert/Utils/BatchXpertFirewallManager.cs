/*
 * Keeps a fixed table of inbound allow rules in the Windows firewall and installs, removes and
 * inspects them by rule name. Every firewall access is a late-bound call on a policy object
 * created afresh for that call, so nothing is cached between calls and each answer reflects the
 * firewall's state at the moment it is asked. GetRuleInstallStatus matches installed rules to
 * Definitions by name, ignoring case, and AreAllRulesInstalled builds on it. InstallExceptions
 * removes each name before adding its new rule, and Uninstall removes by the same names.
 */
using System;
using System.Collections.Generic;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.BatchXpert.Utils
{
    /// <summary>
    /// The suite's exceptions in the Windows firewall: inbound rules of the group "BatchXpert" for SQL Server, the
    /// sync and file transfer services, their discovery and ICMP echo (ping). Installed, removed and checked through
    /// the firewall's COM objects HNetCfg.FwPolicy2 and HNetCfg.FWRule.
    /// </summary>
    public class BatchXpertFirewallManager
    {
        /// <summary>
        /// These values are written to, and compared with, the rules' Protocol, Direction and
        /// Action properties; the protocol values are IP protocol numbers.
        /// </summary>
        private const int ProtocolIcmpV4 = 1;
        private const int ProtocolTcp = 6;
        private const int ProtocolUdp = 17;
        private const int DirectionIn = 1;
        private const int ActionAllow = 1;
        /// <summary>
        /// Written to each new rule's Grouping only; lookups and removals go by rule name, not by
        /// group.
        /// </summary>
        private const string RuleGroup = "BatchXpert";

        /// <summary>
        /// An immutable description of one rule. LocalPorts is null for the ICMP rule and
        /// IcmpTypesAndCodes is null for the port rules; InstallExceptions writes neither property
        /// when it is null.
        /// </summary>
        public class RuleDefinition
        {
            public string Name { get; private set; }
            public int Protocol { get; private set; }
            public string LocalPorts { get; private set; }
            public string IcmpTypesAndCodes { get; private set; }

            internal RuleDefinition(string name, int protocol, string localPorts, string icmpTypesAndCodes)
            {
                Name = name;
                Protocol = protocol;
                LocalPorts = localPorts;
                IcmpTypesAndCodes = icmpTypesAndCodes;
            }
        }

        /// <summary>An installed rule.</summary>
        public class FirewallRule
        {
            /// <summary>
            /// The live COM rule object, so IsEnable reads the rule's current state on every access
            /// rather than a value captured when this wrapper was built.
            /// </summary>
            private readonly object _Rule;

            internal FirewallRule(object rule)
            {
                _Rule = rule;
            }

            public bool IsEnable
            {
                get { return Conversions.ToBoolean(Get(_Rule, "Enabled")); }
            }
        }

        public class RuleInstallStatus
        {
            public RuleDefinition Definition { get; internal set; }
            /// <summary>
            /// True when some firewall rule carries the definition's name, whatever its protocol,
            /// ports or enabled state.
            /// </summary>
            public bool isInstalled { get; internal set; }
            /// <summary>The installed rule; null when it is not installed.</summary>
            public FirewallRule FirewallRule { get; internal set; }
        }

        /// <summary>
        /// The order here is the order of installation and removal, and the order of the list
        /// GetRuleInstallStatus returns.
        /// </summary>
        public static readonly RuleDefinition[] Definitions =
        {
            new RuleDefinition("BatchXpert SQL Server", ProtocolTcp, "1433", null),
            new RuleDefinition("BatchXpert SQL Server Browser", ProtocolUdp, "1434", null),
            new RuleDefinition("BatchXpert Sync Service", ProtocolTcp, "8883", null),
            new RuleDefinition("BatchXpert File Transfer Service", ProtocolTcp, "8893", null),
            new RuleDefinition("BatchXpert Service Discovery", ProtocolUdp, "3702", null),
            new RuleDefinition("BatchXpert ICMP (Echo, Ping)", ProtocolIcmpV4, null, "8:*"),
        };

        private static object GetPolicy()
        {
            return Interaction.CreateObject("HNetCfg.FwPolicy2");
        }

        private static IEnumerable<object> GetRules()
        {
            // A lazy iterator: the policy is created and its Rules collection walked only when the
            // caller enumerates.
            foreach (object rule in (System.Collections.IEnumerable)Get(GetPolicy(), "Rules"))
            {
                yield return rule;
            }
        }

        // The COM objects are reached late-bound, as Visual Basic reaches them.
        private static object Get(object target, string member, params object[] arguments)
        {
            // The arguments make parameterised properties readable, as FirewallEnabled(profile) in
            // IsFirewallTurnedOn.
            return NewLateBinding.LateGet(target, null, member, arguments, null, null, null);
        }

        private static void Call(object target, string member, params object[] arguments)
        {
            // The final true tells the binder to ignore the member's return value.
            NewLateBinding.LateCall(target, null, member, arguments, null, null, null, true);
        }

        private static void Set(object target, string member, object value)
        {
            NewLateBinding.LateSet(target, null, member, new[] { value }, null, null);
        }

        /// <summary>True when the firewall is on for every network profile that is active now.</summary>
        public bool IsFirewallTurnedOn()
        {
            object policy = GetPolicy();
            // CurrentProfileTypes is a bit mask, and the loop tests one bit at a time; with a mask
            // of 6, for example, the bits 2 and 4 are checked and 1 is skipped.
            int profiles = Conversions.ToInteger(Get(policy, "CurrentProfileTypes"));
            foreach (int profile in new[] { 1, 2, 4 })
            {
                // A profile that is not active is not checked, so a firewall switched off only in
                // an inactive profile still yields true.
                if ((profiles & profile) != 0 && !Conversions.ToBoolean(Get(policy, "FirewallEnabled", profile)))
                {
                    return false;
                }
            }
            // Also true when none of the tested bits is set in the mask.
            return true;
        }

        /// <summary>True when an enabled inbound rule allows ICMPv4 echo requests (type 8).</summary>
        public bool IsEchoEnabled()
        {
            foreach (object rule in GetRules())
            {
                // Every rule in the firewall is considered, not only those of the suite, so an
                // enabled echo rule from anywhere counts.
                if (Conversions.ToBoolean(Get(rule, "Enabled")) && Conversions.ToInteger(Get(rule, "Direction")) == DirectionIn &&
                    Conversions.ToInteger(Get(rule, "Action")) == ActionAllow && Conversions.ToInteger(Get(rule, "Protocol")) == ProtocolIcmpV4)
                {
                    string icmp = Conversions.ToString(Get(rule, "IcmpTypesAndCodes"));
                    // An empty list or "*" covers every ICMP type, echo included.
                    if (string.IsNullOrEmpty(icmp) || icmp == "*")
                    {
                        return true;
                    }
                    // The list holds "type:code" entries separated by commas, and only the type
                    // part is compared; for "3:4,8:*" the second entry gives type 8 and so true.
                    foreach (string typeAndCode in icmp.Split(','))
                    {
                        if (typeAndCode.Split(':')[0].Trim() == "8")
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>True when every rule of the suite is installed and enabled.</summary>
        public bool AreAllRulesInstalled()
        {
            foreach (RuleInstallStatus status in GetRuleInstallStatus())
            {
                // FirewallRule is set whenever isInstalled is true, and the short-circuit keeps
                // the null wrapper of a missing rule from being read.
                if (!status.isInstalled || !status.FirewallRule.IsEnable)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>Installs every rule of the suite anew (an older rule of the same name is replaced), enabled.</summary>
        public void InstallExceptions()
        {
            // One Rules collection serves the whole loop.
            object rules = Get(GetPolicy(), "Rules");
            foreach (RuleDefinition definition in Definitions)
            {
                // Removing the name first means a repeated install replaces the earlier rule
                // instead of adding another beside it.
                Call(rules, "Remove", definition.Name);
                object rule = Interaction.CreateObject("HNetCfg.FWRule");
                Set(rule, "Name", definition.Name);
                Set(rule, "Grouping", RuleGroup);
                Set(rule, "Protocol", definition.Protocol);
                if (definition.LocalPorts != null)
                {
                    Set(rule, "LocalPorts", definition.LocalPorts);
                }
                if (definition.IcmpTypesAndCodes != null)
                {
                    Set(rule, "IcmpTypesAndCodes", definition.IcmpTypesAndCodes);
                }
                Set(rule, "Direction", DirectionIn);
                Set(rule, "Action", ActionAllow);
                // The rule is added only after every property is set.
                Set(rule, "Enabled", true);
                Call(rules, "Add", rule);
            }
        }

        /// <summary>Removes every rule of the suite.</summary>
        public void Uninstall()
        {
            object rules = Get(GetPolicy(), "Rules");
            foreach (RuleDefinition definition in Definitions)
            {
                // Removal goes purely by name, so any rule carrying one of these names is removed,
                // whoever created it.
                Call(rules, "Remove", definition.Name);
            }
        }

        public List<RuleInstallStatus> GetRuleInstallStatus()
        {
            // If several installed rules share a name, the one enumerated last wins, because each
            // assignment overwrites the earlier entry.
            Dictionary<string, object> installed = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            foreach (object rule in GetRules())
            {
                installed[Conversions.ToString(Get(rule, "Name"))] = rule;
            }
            List<RuleInstallStatus> list = new List<RuleInstallStatus>();
            foreach (RuleDefinition definition in Definitions)
            {
                object rule;
                bool isInstalled = installed.TryGetValue(definition.Name, out rule);
                list.Add(new RuleInstallStatus { Definition = definition, isInstalled = isInstalled, FirewallRule = isInstalled ? new FirewallRule(rule) : null });
            }
            return list;
        }
    }
}
