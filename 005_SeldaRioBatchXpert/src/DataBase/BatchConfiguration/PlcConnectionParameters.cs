/*
 * Parses and rebuilds the "Name=Value;..." text that holds a PLC's connection settings, keeping
 * the pairs in a dictionary whose keys ignore case. The S7 subclass reads and writes interface,
 * rack and slot as typed properties over that dictionary, and falls back to defaults for missing
 * names. ToString joins the pairs back into one string.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.InteropServices;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration
{
    /// <summary>
    /// The connection settings of a PLC as BC_PLCS.PLC_CONN_PARAMS holds them: "Name=Value" items separated by ';'.
    /// </summary>
    [ComVisible(true)]
    public class PlcConnectionParameters
    {
        /// <summary>
        /// Keys compare case-insensitively, so "rack" and "Rack" name the same setting.
        /// </summary>
        protected readonly Dictionary<string, string> Values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public PlcConnectionParameters()
        {
        }

        public PlcConnectionParameters(string ConnectionParameters)
        {
            // Empty items, such as the one between ";;" or after a trailing ';', are skipped.
            foreach (string item in ConnectionParameters.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                int i = item.IndexOf('=');
                // An item without '=' or starting with '=' has no name and is rejected; only the
                // first '=' splits, so "Path=a=b" stores "a=b".
                if (i <= 0)
                    throw new FormatException("Malformed PLC connection parameter '" + item + "'");
                // Names and values are trimmed, and a repeated name keeps the last value:
                // "Slot=1;slot=3" gives Slot 3.
                Values[item.Substring(0, i).Trim()] = item.Substring(i + 1).Trim();
            }
        }

        protected string GetValue(string Name, string DefaultValue)
        {
            string value;
            return Values.TryGetValue(Name, out value) ? value : DefaultValue;
        }

        public override string ToString()
        {
            var items = new List<string>();
            foreach (var pair in Values)
                items.Add(pair.Key + "=" + pair.Value);
            return string.Join(";", items);
        }
    }

    /// <summary>
    /// The connection settings of a Siemens S7 PLC: interface, rack and slot (default: Ethernet, rack 0, slot 2).
    /// </summary>
    [ComVisible(true)]
    public class S7PlcConnectionParameters : PlcConnectionParameters
    {
        public enum EnumInterface
        {
            Eth,
            MPI,
            Profibus
        }

        public S7PlcConnectionParameters()
        {
        }

        public S7PlcConnectionParameters(string ConnectionParameters) : base(ConnectionParameters)
        {
        }

        public EnumInterface Interface
        {
            // Case is ignored; a stored name other than Eth, MPI or Profibus makes Enum.Parse
            // throw ArgumentException.
            get { return (EnumInterface)Enum.Parse(typeof(EnumInterface), GetValue("Interface", "Eth"), true); }
            set { Values["Interface"] = value.ToString(); }
        }

        public int Rack
        {
            // A missing Rack reads as 0 and a missing Slot as 2; text that is not an integer makes
            // int.Parse throw FormatException.
            get { return int.Parse(GetValue("Rack", "0"), CultureInfo.InvariantCulture); }
            set { Values["Rack"] = value.ToString(CultureInfo.InvariantCulture); }
        }

        public int Slot
        {
            get { return int.Parse(GetValue("Slot", "2"), CultureInfo.InvariantCulture); }
            set { Values["Slot"] = value.ToString(CultureInfo.InvariantCulture); }
        }
    }
}
