// Stand-in for the SCADA runtime's client API: the line protocol shared by the client (ApplicationIntf) and the
// runtime stand-in (Gp8Komm.exe). One message a line, fields separated by tabs; values travel as a type letter
// (i int, d double, s string, b bytes in hex, n none) and invariant text.
using System;
using System.Globalization;
using System.Text;

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Gp8Komm")]

namespace Velvibex.GaldaTia.GpClientIntf
{
    internal static class Wire
    {
        internal const int DefaultPort = 47800;

        /// <summary>Port from the environment variable GALDATIA_PORT, else 47800.</summary>
        internal static int Port()
        {
            int port;
            return int.TryParse(Environment.GetEnvironmentVariable("GALDATIA_PORT"), out port) ? port : DefaultPort;
        }

        internal static string Join(params string[] fields)
        {
            var sb = new StringBuilder();
            for (int i = 0; i < fields.Length; i++)
            {
                if (i > 0) sb.Append('\t');
                foreach (char c in fields[i] ?? "")
                {
                    if (c == '\\') sb.Append("\\\\");
                    else if (c == '\t') sb.Append("\\t");
                    else if (c == '\n') sb.Append("\\n");
                    else if (c == '\r') sb.Append("\\r");
                    else sb.Append(c);
                }
            }
            return sb.ToString();
        }

        internal static string[] Split(string line)
        {
            string[] parts = line.Split('\t');
            for (int i = 0; i < parts.Length; i++)
            {
                if (parts[i].IndexOf('\\') < 0) continue;
                var sb = new StringBuilder();
                for (int j = 0; j < parts[i].Length; j++)
                {
                    char c = parts[i][j];
                    if (c == '\\' && j + 1 < parts[i].Length)
                    {
                        char n = parts[i][++j];
                        sb.Append(n == 't' ? '\t' : n == 'n' ? '\n' : n == 'r' ? '\r' : n);
                    }
                    else sb.Append(c);
                }
                parts[i] = sb.ToString();
            }
            return parts;
        }

        /// <summary>Type letter and text of a value; bool is sent as int 0/1, as the runtime keeps bits.</summary>
        internal static string[] Encode(object value)
        {
            if (value == null) return new[] { "n", "" };
            if (value is bool) return new[] { "i", (bool)value ? "1" : "0" };
            if (value is byte[]) return new[] { "b", BitConverter.ToString((byte[])value).Replace("-", "") };
            if (value is int || value is short || value is ushort || value is byte || value is sbyte)
                return new[] { "i", Convert.ToInt32(value).ToString(CultureInfo.InvariantCulture) };
            if (value is uint || value is long || value is ulong || value is float || value is double || value is decimal)
                return new[] { "d", Convert.ToDouble(value).ToString("R", CultureInfo.InvariantCulture) };
            return new[] { "s", value.ToString() };
        }

        internal static object Decode(string type, string text)
        {
            switch (type)
            {
                case "i": return int.Parse(text, CultureInfo.InvariantCulture);
                case "d": return double.Parse(text, CultureInfo.InvariantCulture);
                case "s": return text;
                case "b":
                    var bytes = new byte[text.Length / 2];
                    for (int i = 0; i < bytes.Length; i++) bytes[i] = Convert.ToByte(text.Substring(i * 2, 2), 16);
                    return bytes;
                default: return null;
            }
        }
    }
}
