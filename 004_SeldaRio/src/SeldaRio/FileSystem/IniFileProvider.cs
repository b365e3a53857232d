/*
 * Each call reads the whole file again, and Write rewrites it completely, so no content is held
 * between calls. FindKey is the one lookup that reading and writing share: it walks the lines,
 * tracks whether the most recent header names the wanted section, and returns the first matching
 * key line within it.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace SeldaRio.FileSystem
{
    /// <summary>
    /// Reads and writes "key=value" entries in the [sections] of an INI file. Section and key names are
    /// compared without case; a write keeps every other line of the file and creates file, section or key
    /// where missing.
    /// </summary>
    public class IniFileProvider
    {
        private readonly string _FileName;

        public IniFileProvider(string fileName)
        {
            _FileName = fileName;
        }

        public string ReadString(string section, string key, string defaultValue)
        {
            List<string> lines = ReadLines();
            int index = FindKey(lines, section, key);
            // The value is everything after the first '=', trimmed; "a = b=c" reads as "b=c".
            return index < 0 ? defaultValue : lines[index].Substring(lines[index].IndexOf('=') + 1).Trim();
        }

        /// <summary>
        /// A missing key or a value that is no integer reads as 0.
        /// </summary>
        public int ReadInteger(string section, string key)
        {
            int value;
            // TryParse leaves value at 0 when it fails, so a missing key (default "0") and text
            // that is not a number both give 0.
            int.TryParse(ReadString(section, key, "0"), NumberStyles.Integer, CultureInfo.InvariantCulture, out value);
            return value;
        }

        public void Write(string section, string key, object value)
        {
            List<string> lines = ReadLines();
            // Invariant culture makes 1.5 be written with a dot whatever the machine's locale; the
            // key is written exactly as passed.
            string line = key + "=" + Convert.ToString(value, CultureInfo.InvariantCulture);
            int index = FindKey(lines, section, key);
            if (index >= 0)
            {
                lines[index] = line;
            }
            else
            {
                int sectionIndex = lines.FindIndex(l => IsSection(l, section));
                if (sectionIndex < 0)
                {
                    // A missing section is appended at the end of the file together with the new
                    // key.
                    lines.Add("[" + section + "]");
                    lines.Add(line);
                }
                else
                {
                    // The scan runs to the next header, then steps back over blank lines so the
                    // key follows the section's last entry. Example: "[A]", "a=1", "", "[B]" stops
                    // at 3, steps back to 2, and inserts there, keeping the blank line before [B].
                    int end = sectionIndex + 1;
                    while (end < lines.Count && !lines[end].TrimStart().StartsWith("[")) end++;
                    while (end > sectionIndex + 1 && lines[end - 1].Trim().Length == 0) end--;
                    lines.Insert(end, line);
                }
            }
            // WriteAllLines creates the file if it does not exist yet.
            File.WriteAllLines(_FileName, lines);
        }

        private List<string> ReadLines()
        {
            // A missing file reads as empty, so reads return their defaults.
            return File.Exists(_FileName) ? new List<string>(File.ReadAllLines(_FileName)) : new List<string>();
        }

        private static bool IsSection(string line, string section)
        {
            return string.Equals(line.Trim(), "[" + section + "]", StringComparison.OrdinalIgnoreCase);
        }

        private static int FindKey(List<string> lines, string section, string key)
        {
            bool inSection = false;
            for (int i = 0; i < lines.Count; i++)
            {
                string line = lines[i].Trim();
                // Any line beginning with '[' switches the section, including headers of other
                // sections, and lines before the first header belong to no section.
                if (line.StartsWith("["))
                {
                    inSection = IsSection(line, section);
                }
                else if (inSection && line.Contains("=") &&
                         string.Equals(line.Substring(0, line.IndexOf('=')).Trim(), key, StringComparison.OrdinalIgnoreCase))
                {
                    // The first matching key in the section wins; later duplicates are neither
                    // read nor overwritten.
                    return i;
                }
            }
            return -1;
        }
    }
}
