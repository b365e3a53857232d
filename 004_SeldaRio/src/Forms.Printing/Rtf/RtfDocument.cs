using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace SeldaRio.Forms.Rtf
{
    /// <summary>
    /// An RTF document split into its font table, colour table, the rest of its header and its
    /// body, so that documents can be joined: the body of a "compatible" document (one that uses
    /// the same font and colour numbers) is appended as it stands, and MakeCompatibleWith renumbers
    /// a document's fonts and colours onto the tables of another. A complete document nested in
    /// the body ({\rtf1 ...} inserted into another document) is reduced to a plain group.
    /// </summary>
    public class RtfDocument
    {
        private const string DefaultPrefix = @"\ansi\ansicpg1252\deff0";
        private static readonly string[] FontWords = { "f", "af", "deff" };
        private static readonly string[] ColorWords = { "cf", "cb", "highlight", "chcbpat", "chcfpat", "cbpat", "cfpat", "clcbpat", "clcfpat", "brdrcf", "trcbpat", "trcfpat" };

        private string _Prefix = DefaultPrefix;
        private List<string> _Fonts = new List<string>();
        private List<string> _Colors = new List<string>();
        private string _HeaderGroups = "";
        private string _Body = "";
        private bool _IsEmpty = true;

        public RtfDocument()
        {
        }

        public RtfDocument(string Rtf)
        {
            Parse(Rtf ?? "");
            _IsEmpty = false;
        }

        /// <summary>
        /// The complete document.
        /// </summary>
        public string Rtf
        {
            get
            {
                var sb = new StringBuilder();
                sb.Append(@"{\rtf1").Append(_Prefix);
                sb.Append(@"{\fonttbl");
                for (int i = 0; i < _Fonts.Count; i++) sb.Append(@"{\f").Append(i).Append(_Fonts[i]).Append('}');
                sb.Append('}');
                sb.Append(@"{\colortbl");
                foreach (string c in _Colors) sb.Append(c).Append(';');
                sb.Append('}');
                sb.Append(_HeaderGroups);
                sb.Append("\r\n").Append(_Body).Append('}');
                return sb.ToString();
            }
        }

        /// <summary>
        /// Appends the body of a document that uses this document's font and colour numbers. The
        /// first document appended to an empty one gives it its header as well.
        /// </summary>
        public void AppendCompatibleRtf(string Rtf)
        {
            var other = new RtfDocument(Rtf);
            if (_IsEmpty)
            {
                _Prefix = other._Prefix;
                _Fonts = new List<string>(other._Fonts);
                _Colors = new List<string>(other._Colors);
                _HeaderGroups = other._HeaderGroups;
                _Body = other._Body;
                _IsEmpty = false;
            }
            else
            {
                _Body += other._Body;
            }
        }

        public void MakeCompatibleWith(string Rtf)
        {
            MakeCompatibleWith(new RtfDocument(Rtf));
        }

        /// <summary>
        /// Takes over the font and colour tables of the reference and renumbers this document's
        /// fonts and colours to match; entries the reference lacks are added behind its own.
        /// </summary>
        public void MakeCompatibleWith(RtfDocument Reference)
        {
            var fonts = new List<string>(Reference._Fonts);
            var colors = new List<string>(Reference._Colors);
            int[] fontMap = MapInto(_Fonts, fonts);
            int[] colorMap = MapInto(_Colors, colors);
            _Prefix = Renumber(_Prefix, fontMap, colorMap);
            _Body = Renumber(_Body, fontMap, colorMap);
            _Fonts = fonts;
            _Colors = colors;
        }

        /// <summary>
        /// Adds the fonts and colours of the other document that this one lacks to the end of its
        /// tables, so that the other can then be made compatible with this one.
        /// </summary>
        public void ImportColorsAndFonts(RtfDocument Other)
        {
            MapInto(Other._Fonts, _Fonts);
            MapInto(Other._Colors, _Colors);
        }

        /// <summary>
        /// The page header ({\header ...}) of the document as a document of its own, or Nothing.
        /// </summary>
        public RtfDocument GetPageHeader()
        {
            return ExtractGroup("header");
        }

        /// <summary>
        /// The page footer ({\footer ...}) of the document as a document of its own, or Nothing.
        /// </summary>
        public RtfDocument GetPageFooter()
        {
            return ExtractGroup("footer");
        }

        /// <summary>
        /// The text of the body, without page headers and footers: paragraphs end in a line
        /// break, tabs stay tabs, pictures and hidden destinations are left out.
        /// </summary>
        internal string ToPlainText()
        {
            var sb = new StringBuilder();
            string b = _Body;
            int skipDepth = -1;
            int depth = 0;
            Encoding encoding = Encoding.GetEncoding(1252);
            for (int i = 0; i < b.Length; i++)
            {
                char c = b[i];
                if (c == '{')
                {
                    depth++;
                    if (skipDepth < 0 && IsSkippedGroup(b, i)) skipDepth = depth;
                    continue;
                }
                if (c == '}')
                {
                    if (depth == skipDepth) skipDepth = -1;
                    depth--;
                    continue;
                }
                if (c == '\r' || c == '\n') continue;
                if (c != '\\')
                {
                    if (skipDepth < 0) sb.Append(c);
                    continue;
                }
                string word;
                int param;
                bool hasParam;
                int next = ReadControl(b, i, out word, out param, out hasParam);
                if (skipDepth < 0)
                {
                    switch (word)
                    {
                        case "par":
                        case "line":
                        case "row":
                            sb.Append("\r\n");
                            break;
                        case "tab":
                        case "cell":
                            sb.Append('\t');
                            break;
                        case "'":
                            sb.Append(encoding.GetString(new[] { (byte)param }));
                            break;
                        case "u":
                            sb.Append((char)(param < 0 ? param + 65536 : param));
                            if (next < b.Length && b[next] == '?') next++;
                            break;
                        case "\\":
                        case "{":
                        case "}":
                            sb.Append(word);
                            break;
                        case "~":
                            sb.Append('\u00A0');
                            break;
                    }
                }
                i = next - 1;
            }
            return sb.ToString();
        }

        #region Parsing
        private void Parse(string rtf)
        {
            int start = rtf.IndexOf(@"{\rtf", StringComparison.Ordinal);
            if (start < 0)
            {
                // Plain text: kept as the body of an otherwise empty document.
                _Body = Escape(rtf);
                return;
            }
            int end = MatchingBrace(rtf, start);
            int i = start + 1;
            string word;
            int param;
            bool hasParam;
            i = ReadControl(rtf, i, out word, out param, out hasParam); // \rtf1
            int prefixStart = i;
            while (i < end)
            {
                if (rtf[i] == '\\' && !IsBodyWord(rtf, i)) i = ReadControl(rtf, i, out word, out param, out hasParam);
                else if (rtf[i] == '\r' || rtf[i] == '\n') i++;
                else break;
            }
            _Prefix = rtf.Substring(prefixStart, i - prefixStart).TrimEnd('\r', '\n');
            var header = new StringBuilder();
            while (true)
            {
                int g = i;
                while (g < end && (rtf[g] == '\r' || rtf[g] == '\n' || rtf[g] == ' ')) g++;
                if (g >= end || rtf[g] != '{') break;
                string name = GroupName(rtf, g);
                if (name != "fonttbl" && name != "colortbl" && name != "stylesheet" && name != "info" && name != "*") break;
                int close = MatchingBrace(rtf, g);
                string group = rtf.Substring(g, close - g + 1);
                if (name == "fonttbl") ParseFonts(group);
                else if (name == "colortbl") ParseColors(group);
                else header.Append(group);
                i = close + 1;
            }
            _HeaderGroups = header.ToString();
            while (i < end && (rtf[i] == '\r' || rtf[i] == '\n')) i++;
            _Body = Flatten(rtf.Substring(i, end - i));
        }

        private void ParseFonts(string group)
        {
            _Fonts.Clear();
            var numbered = new SortedDictionary<int, string>();
            string inner = group.Substring(@"{\fonttbl".Length, group.Length - @"{\fonttbl".Length - 1);
            int i = 0;
            while (i < inner.Length)
            {
                int entryEnd;
                string entry;
                if (inner[i] == '{')
                {
                    entryEnd = MatchingBrace(inner, i);
                    entry = inner.Substring(i + 1, entryEnd - i - 1);
                    i = entryEnd + 1;
                }
                else if (inner[i] == '\\')
                {
                    entryEnd = inner.IndexOf(';', i);
                    if (entryEnd < 0) entryEnd = inner.Length - 1;
                    entry = inner.Substring(i, entryEnd - i + 1);
                    i = entryEnd + 1;
                }
                else
                {
                    i++;
                    continue;
                }
                string word;
                int param;
                bool hasParam;
                int after = ReadControl(entry, 0, out word, out param, out hasParam);
                if (word == "f" && hasParam && !numbered.ContainsKey(param)) numbered.Add(param, entry.Substring(after));
            }
            // Fonts are kept by position; a gap in the numbers gets a copy of the next font.
            int expected = 0;
            foreach (var pair in numbered)
            {
                while (expected < pair.Key) { _Fonts.Add(pair.Value); expected++; }
                _Fonts.Add(pair.Value);
                expected++;
            }
        }

        private void ParseColors(string group)
        {
            _Colors.Clear();
            string inner = group.Substring(@"{\colortbl".Length, group.Length - @"{\colortbl".Length - 1);
            string[] parts = inner.Split(';');
            for (int i = 0; i < parts.Length - 1; i++) _Colors.Add(parts[i].Trim());
        }

        /// <summary>
        /// Replaces every complete document nested in the body by a group holding its body. The
        /// nested document uses this one's numbers (it was made compatible with it); the fonts and
        /// colours it has beyond this one's tables are added to them.
        /// </summary>
        private string Flatten(string body)
        {
            int nested = body.IndexOf(@"{\rtf", StringComparison.Ordinal);
            if (nested < 0) return body;
            int close = MatchingBrace(body, nested);
            var inner = new RtfDocument(body.Substring(nested, close - nested + 1));
            for (int i = _Fonts.Count; i < inner._Fonts.Count; i++) _Fonts.Add(inner._Fonts[i]);
            for (int i = _Colors.Count; i < inner._Colors.Count; i++) _Colors.Add(inner._Colors[i]);
            return body.Substring(0, nested) + "{" + inner._Body + "}" + Flatten(body.Substring(close + 1));
        }

        private RtfDocument ExtractGroup(string name)
        {
            int i = 0;
            while ((i = _Body.IndexOf('{', i)) >= 0)
            {
                string group = GroupName(_Body, i);
                if (group == name || group == name + "r" || group == name + "f" || group == name + "l")
                {
                    int close = MatchingBrace(_Body, i);
                    string word;
                    int param;
                    bool hasParam;
                    int contentStart = ReadControl(_Body, i + 1, out word, out param, out hasParam);
                    var part = new RtfDocument
                    {
                        _Prefix = _Prefix,
                        _Fonts = new List<string>(_Fonts),
                        _Colors = new List<string>(_Colors),
                        _HeaderGroups = _HeaderGroups,
                        _Body = _Body.Substring(contentStart, close - contentStart).TrimStart(' '),
                        _IsEmpty = false
                    };
                    return part;
                }
                i++;
            }
            return null;
        }
        #endregion

        #region Helpers
        private static string Escape(string text)
        {
            var sb = new StringBuilder();
            foreach (char c in text)
            {
                if (c == '\\' || c == '{' || c == '}') sb.Append('\\').Append(c);
                else if (c == '\n') sb.Append("\\par\r\n");
                else if (c == '\r') continue;
                else if (c > 127) sb.Append("\\u").Append((int)(short)c).Append('?');
                else sb.Append(c);
            }
            return sb.ToString();
        }

        /// <summary>
        /// Adds each entry missing from the target to its end; returns, for each source index, the
        /// index in the target.
        /// </summary>
        private static int[] MapInto(List<string> source, List<string> target)
        {
            var map = new int[source.Count];
            for (int i = 0; i < source.Count; i++)
            {
                string key = Normalize(source[i]);
                int found = target.FindIndex(t => Normalize(t) == key);
                if (found < 0)
                {
                    target.Add(source[i]);
                    found = target.Count - 1;
                }
                map[i] = found;
            }
            return map;
        }

        private static string Normalize(string entry)
        {
            return entry.Replace("\r", "").Replace("\n", "").Trim().ToLowerInvariant();
        }

        private static string Renumber(string rtf, int[] fontMap, int[] colorMap)
        {
            var sb = new StringBuilder();
            int i = 0;
            while (i < rtf.Length)
            {
                if (rtf[i] != '\\')
                {
                    sb.Append(rtf[i]);
                    i++;
                    continue;
                }
                string word;
                int param;
                bool hasParam;
                int next = ReadControl(rtf, i, out word, out param, out hasParam);
                int[] map = Array.IndexOf(FontWords, word) >= 0 ? fontMap : Array.IndexOf(ColorWords, word) >= 0 ? colorMap : null;
                if (hasParam && map != null && param >= 0 && param < map.Length)
                {
                    string rest = rtf.Substring(i, next - i);
                    int digitsEnd = 1 + word.Length;
                    while (digitsEnd < rest.Length && (char.IsDigit(rest[digitsEnd]) || rest[digitsEnd] == '-')) digitsEnd++;
                    sb.Append('\\').Append(word).Append(map[param].ToString(CultureInfo.InvariantCulture)).Append(rest.Substring(digitsEnd));
                }
                else sb.Append(rtf, i, next - i);
                i = next;
            }
            return sb.ToString();
        }

        /// <summary>
        /// Reads the control word or symbol at position i (a backslash) and returns the position
        /// after it, including the space that ends a control word. A symbol's word is the symbol
        /// itself; \'hh gives the word "'" with the byte as parameter.
        /// </summary>
        private static int ReadControl(string rtf, int i, out string word, out int param, out bool hasParam)
        {
            param = 0;
            hasParam = false;
            int j = i + 1;
            if (j >= rtf.Length)
            {
                word = "";
                return j;
            }
            if (!char.IsLetter(rtf[j]))
            {
                word = rtf[j].ToString();
                if (rtf[j] == '\'' && j + 2 < rtf.Length)
                {
                    int.TryParse(rtf.Substring(j + 1, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out param);
                    hasParam = true;
                    return j + 3;
                }
                return j + 1;
            }
            int wordStart = j;
            while (j < rtf.Length && char.IsLetter(rtf[j])) j++;
            word = rtf.Substring(wordStart, j - wordStart);
            int numStart = j;
            if (j < rtf.Length && rtf[j] == '-') j++;
            while (j < rtf.Length && char.IsDigit(rtf[j])) j++;
            if (j > numStart && !(j == numStart + 1 && rtf[numStart] == '-'))
            {
                hasParam = int.TryParse(rtf.Substring(numStart, j - numStart), NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, out param);
            }
            else j = numStart;
            if (j < rtf.Length && rtf[j] == ' ') j++;
            return j;
        }

        private static int MatchingBrace(string rtf, int open)
        {
            int depth = 0;
            for (int i = open; i < rtf.Length; i++)
            {
                char c = rtf[i];
                if (c == '\\') { i++; continue; }
                if (c == '{') depth++;
                else if (c == '}')
                {
                    depth--;
                    if (depth == 0) return i;
                }
            }
            return rtf.Length - 1;
        }

        /// <summary>
        /// The first control word of the group opening at position open ("*" for {\*\...}).
        /// </summary>
        private static string GroupName(string rtf, int open)
        {
            int i = open + 1;
            while (i < rtf.Length && (rtf[i] == '\r' || rtf[i] == '\n')) i++;
            if (i >= rtf.Length || rtf[i] != '\\') return "";
            string word;
            int param;
            bool hasParam;
            ReadControl(rtf, i, out word, out param, out hasParam);
            return word;
        }

        /// <summary>
        /// Control words that start the body although they stand before the first group.
        /// </summary>
        private static bool IsBodyWord(string rtf, int i)
        {
            string word;
            int param;
            bool hasParam;
            ReadControl(rtf, i, out word, out param, out hasParam);
            return word == "viewkind" || word == "pard" || word == "sectd" || word == "plain" || word == "par" || word.Length == 1;
        }

        private static bool IsSkippedGroup(string rtf, int open)
        {
            string name = GroupName(rtf, open);
            return name == "*" || name == "pict" || name == "fonttbl" || name == "colortbl" || name == "stylesheet" || name == "info"
                || name.StartsWith("header", StringComparison.Ordinal) || name.StartsWith("footer", StringComparison.Ordinal) || name == "object";
        }
        #endregion
    }
}
