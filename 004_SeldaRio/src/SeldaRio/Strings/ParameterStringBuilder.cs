/*
 * Reads and writes strings of key/value pairs such as "a=1;b=2" through the Parameters dictionary.
 * Parse splits the text on parameter delimiters that lie outside single or double quotes and
 * passes each piece to FoundParameter. FoundParameter splits a piece at its first unquoted
 * key/value delimiter, strips one outer pair of quotes from the key and the value, and adds them.
 * ToString, which Compile and the ParameterString getter return, writes the dictionary back and
 * wraps in double quotes any key or value holding either delimiter or an apostrophe. Both
 * directions read the delimiter properties at call time, so changing them between calls changes
 * the format.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace SeldaRio.Strings
{

    /// <summary>
    /// Dictionary 
    /// </summary>
    [CLSCompliant(true)]
    public class ParameterStringBuilder
    {

        /// <summary>
        /// Separates one key/value pair from the next; ';' unless set otherwise.
        /// </summary>
        private char _ParameterDelimieter;
        public char ParameterDelimieter {
            get { return _ParameterDelimieter; }
            set { _ParameterDelimieter = value; }
        }


        private char _KeyValueDelimieter;
        public char KeyValueDelimieter {
            get { return _KeyValueDelimieter; }
            set { _KeyValueDelimieter = value; }
        }


        /// <summary>
        /// There is no setter, but the dictionary itself is writable: entries added here are
        /// written out by ToString, and Parse clears them.
        /// </summary>
        private IDictionary<string, string> _Parameters;
        public IDictionary<string, string> Parameters {
            get { return _Parameters; }
        }

        /// <summary>
        /// Reading rebuilds the text from Parameters; assigning replaces every entry with the pairs
        /// parsed from the new text.
        /// </summary>
        public string ParameterString {
            get { return this.ToString(); }
            set { Parse(value); }
        }



        /// <summary>
        /// Instantiats new ParameterStringBuilder with Delimiters '<c>;</c>' and '<c>=</c>'
        /// </summary>
        /// <remarks></remarks>
        public ParameterStringBuilder() {
            ParameterDelimieter = ';';
            KeyValueDelimieter = '=';
            _Parameters = new Dictionary<string, string>();
        }

        /// <summary>
        /// Instantiats new ParameterStringBuilder with Delimiters of choice
        /// </summary>
        /// <param name="parameterDelimiter"></param>
        /// <param name="keyValueDelimiter"></param>
        /// <remarks></remarks>
        public ParameterStringBuilder(char parameterDelimiter, char keyValueDelimiter) : this() {
            // this() runs first and creates the empty dictionary; the default delimiters it sets
            // are then overwritten.
            ParameterDelimieter = parameterDelimiter;
            KeyValueDelimieter = keyValueDelimiter;
        }

        /// <summary>
        /// Parse a string using Internal settings
        /// </summary>
        /// <param name="parameterString">A Key/Value paired parameter string</param>
        /// <remarks></remarks>
        public void Parse(string parameterString)
        {

            // Clearing first makes Parse a replacement rather than a merge; if a later piece
            // throws, the pairs added before it stay in the dictionary.
            _Parameters.Clear();
            StringBuilder TMP_str = new StringBuilder();
            char[] Chars = parameterString.ToCharArray();

            bool InQuotes = false;
            char Quote = '"';
            for (int i = 0; i < Chars.Length; i++)
            {
                char c = Chars[i];

                // Double and single quotes both open a quoted part, which only the same quote
                // character ends, so a ' inside "..." stays text.
                if (((c + "" == "\"") | (c + "" == "'")) && (!InQuotes || c == Quote))
                {
                    InQuotes = !InQuotes;
                    Quote = c;
                }

                if (!InQuotes && c == ParameterDelimieter)
                {
                    FoundParameter(TMP_str.ToString());
                    TMP_str.Clear();
                }
                else
                {
                    // Quote characters are kept in the piece because FoundParameter needs them to
                    // find the unquoted key/value delimiter and to strip the outer quotes.
                    TMP_str.Append(c);
                }
            }
            // Flushes the text after the last delimiter; a trailing delimiter leaves an empty
            // piece, which FoundParameter ignores.
            FoundParameter(TMP_str.ToString());
        }

        private void FoundParameter(string parameter)
        {

            // Empty and whitespace-only pieces are skipped, so "a=1;;b=2" and "" parse without
            // error.
            if (!string.IsNullOrWhiteSpace(parameter))
            {
                bool InQuotes = false;
                char Quote = '"';

                char[] Chars = parameter.ToCharArray();
                bool foundDelimiter = false;
                for (int a = 0; a <= Chars.Length - 1; a++)
                {
                    if (((Chars[a] + "" == "\"") | (Chars[a] + "" == "'")) && (!InQuotes || Chars[a] == Quote))
                    {
                        InQuotes = !InQuotes;
                        Quote = Chars[a];
                    }

                    // Only the first unquoted key/value delimiter splits the pair, so "a=b=c" adds
                    // key "a" with value "b=c".
                    if (!InQuotes && Chars[a] == KeyValueDelimieter)
                    {
                        // Key and value are not trimmed, and the value may be empty: "a=" gives
                        // key "a" and value "". A quoted key such as "\"x;y\"=1" gives key "x;y".
                        string Key = RemoveDoubleQuotes(parameter.Substring(0, a));
                        string Value = RemoveDoubleQuotes(parameter.Substring(a + 1));

                        // The constructor creates a Dictionary<string, string>, whose Add throws
                        // ArgumentException for a key already present, as in "a=1;a=2".
                        Parameters.Add(Key, Value);
                        foundDelimiter = true;
                        break;
                    }
                }
                // A piece with no unquoted key/value delimiter, such as "a" or "\"a=b\"", ends
                // parsing with this exception.
                if (!foundDelimiter)
                    throw new KeyNotFoundException("the parameters string is malformed. One of the Key/Value pairs does not contain an Key/Value delimiter");
            }
        }

        /// <summary>
        /// Strips one outer pair of matching quotes, double or single; a quote on only one end, or
        /// two different quote kinds, leaves the text unchanged.
        /// </summary>
        private string RemoveDoubleQuotes(string s)
        {
            string functionReturnValue;
            if (s.StartsWith("\"") && s.EndsWith("\"")) {
                functionReturnValue = s.Substring(1, s.Length - 2);
            } else if (s.StartsWith("'") && s.EndsWith("'")) {
                functionReturnValue = s.Substring(1, s.Length - 2);
            } else {
                functionReturnValue = s;
            }
            return functionReturnValue;
        }

        private string AddDoubleQuotes(string s)
        {
            return "\"" + s + "\"";
        }

        /// <summary>
        /// Compile a Parameter string
        /// </summary>
        /// <returns>Compiled Parameters string</returns>
        /// <remarks></remarks>

        public string Compile()
        {
            // Returns the same text as ToString and the ParameterString getter.
            return this.ToString();
        }

        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            bool first = true;
            // Pairs are written in the dictionary's enumeration order, with the parameter
            // delimiter placed only between pairs and never at the end.
            foreach (KeyValuePair<string, string> Parameter in Parameters)
            {
                if (first)
                {
                    first = false;
                }
                else
                {
                    sb.Append(ParameterDelimieter);
                }

                // Quoting only when a delimiter or an apostrophe is present keeps the output
                // parseable by Parse; an apostrophe alone would open a quoted part there.
                if (Parameter.Key.Contains(ParameterDelimieter + "") | Parameter.Key.Contains(KeyValueDelimieter + "") | Parameter.Key.Contains("'"))
                {
                    sb.Append(AddDoubleQuotes(Parameter.Key));
                }
                else
                {
                    sb.Append(Parameter.Key);
                }

                sb.Append(KeyValueDelimieter);

                // Example with the default delimiters: key "x" and value "a;b" are written as
                // x="a;b". Parse reads this back as one pair because the ';' lies inside quotes,
                // and RemoveDoubleQuotes then drops the quotes.
                if (Parameter.Value.Contains(ParameterDelimieter + "") | Parameter.Value.Contains(KeyValueDelimieter + "") | Parameter.Value.Contains("'"))
                {
                    sb.Append(AddDoubleQuotes(Parameter.Value));
                }
                else
                {
                    sb.Append(Parameter.Value);
                }
            }

            return sb.ToString();
        }

    }

}
