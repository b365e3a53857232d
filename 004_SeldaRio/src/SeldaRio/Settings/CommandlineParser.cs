/*
 * Turns command-line input into a case-insensitive map from parameter names to string values. The
 * string overload splits raw text on spaces outside quotes, drops the quote characters, and passes
 * the tokens to the array overload. That overload recognises -, -- or / prefixes and = or :
 * separators, pairs a bare name with the token that follows as its value, and stores "true" for a
 * name with no value. Lookups use the indexer or TryGetParamValue, and each parse call replaces
 * earlier results. Static helpers print an application header or an error to the console and can
 * open a new console window.
 */
using System;
using SeldaRio.My;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.Settings
{
    [Obsolete("The Commandline parser has been superseded by Commandline.CommandlineParser")]
    public class CommandLineParser
    {
        // Variables
        private System.Collections.Specialized.StringDictionary Parameters;

        // Properties
        public System.Collections.Specialized.StringDictionary Items
        {
            get
            {
                // Each ParseArguments call replaces this with a new dictionary, so a reference
                // kept from an earlier parse keeps the old values.
                return this.Parameters;
            }
        }
        public string this[string param]
        {
            get 
            {
                if (!Parameters.ContainsKey(param))
                {
                    return null;
                }
                else
                {
                    return Parameters[param];
                }
            }
        }

        // Constructors
        public CommandLineParser(string args)
        {
            ParseArguments(args);
        }
        public CommandLineParser(string[] args)
        {
            ParseArguments(args);
        }

        // Methods
        public void ParseArguments(string args)
        {

            // Trimming first stops leading and trailing spaces from producing empty tokens at the
            // ends.
            System.Text.StringBuilder tmp = new System.Text.StringBuilder(args.Trim());
            System.Collections.Generic.List<string> seperated = new System.Collections.Generic.List<string>();
            System.Text.StringBuilder currentSubItem = new System.Text.StringBuilder();
            bool escape = false;
            var loopTo = tmp.Length - 1;
            for (int i = 0; i <= loopTo; i++)
            {
                if (Operators.CompareString(Conversions.ToString(tmp[i]), " ", false) == 0 & !escape)
                {
                    seperated.Add(currentSubItem.ToString());
                    currentSubItem = new System.Text.StringBuilder();
                }
                else if (Operators.CompareString(Conversions.ToString(tmp[i]), "'", false) == 0 | Operators.CompareString(Conversions.ToString(tmp[i]), "\"", false) == 0)
                {
                    // Both ' and " flip the same flag and are never copied, so /p:"a b" becomes
                    // the single token /p:a b, and a ' can close a section that a " opened.
                    escape = !escape;
                }
                else
                {
                    currentSubItem.Append(tmp[i]);
                }
            }
            // The last token has no trailing space to flush it, so it is added here unless it is
            // empty.
            if (currentSubItem.Length != 0)
                seperated.Add(currentSubItem.ToString());
            ParseArguments(seperated.ToArray());
        }

        public void ParseArguments(string[] args)
        {
            // Results from any earlier parse are discarded here.
            Parameters = new System.Collections.Specialized.StringDictionary();
            // Split with a limit of 3. A leading prefix leaves an empty first part: -name gives
            // ["", "name"] (2 parts), /p:v gives ["", "p", "v"] (3 parts), and /p:a:b gives ["",
            // "p", "a:b"] because splitting stops at three. --name matches the greedy -{1,2} as
            // one prefix.
            var Spliter = new System.Text.RegularExpressions.Regex("^-{1,2}|^/|=|:", System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.Compiled);
            // Removes at most one leading and one trailing quote, keeping the text between them.
            var Remover = new System.Text.RegularExpressions.Regex(@"^['""]?(.*?)['""]?$", System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.Compiled);
            string Parameter = null;
            string[] Parts;
            // Valid parameters forms:
            // {-,/,--}param{ ,=,:}((",')value(",'))
            // Examples: 
            // -param1 value1 --param2 /param3:"Test-:-work" 
            //   /param4=happy -param5 '--=nice=--'
            foreach (string Txt in args)
            {
                // Look for new parameters (-,/ or --) and a
                // possible enclosed value (=,:)
                Parts = Spliter.Split(Txt, 3);
                switch (Parts.Length)
                {
                    // Found a value (for the last parameter 
                    // found (space separator))
                    case 1:
                        if (Parameter != null)
                        {
                            // The first value wins: when a name repeats, its later value is
                            // dropped.
                            if (!Parameters.ContainsKey(Parameter))
                            {
                                Parts[0] =
                                    Remover.Replace(Parts[0], "$1");

                                Parameters.Add(Parameter, Parts[0]);
                            }
                            Parameter = null;
                        }
                        // else Error: no parameter waiting for a value (skipped)
                        break;

                    // Found just a parameter
                    case 2:
                        // The last parameter is still waiting. 
                        // With no value, set it to true.
                        if (Parameter != null)
                        {
                            if (!Parameters.ContainsKey(Parameter))
                                Parameters.Add(Parameter, "true");
                        }
                        // Kept so that the next 1-part token becomes its value, e.g. -out file.txt
                        // stores out=file.txt.
                        Parameter = Parts[1];
                        break;

                    // Parameter with enclosed value
                    case 3:
                        // The last parameter is still waiting. 
                        // With no value, set it to true.
                        if (Parameter != null)
                        {
                            if (!Parameters.ContainsKey(Parameter))
                                Parameters.Add(Parameter, "true");
                        }

                        Parameter = Parts[1];

                        // Remove possible enclosing characters (",')
                        if (!Parameters.ContainsKey(Parameter))
                        {
                            Parts[2] = Remover.Replace(Parts[2], "$1");
                            Parameters.Add(Parameter, Parts[2]);
                        }

                        // Cleared because the value was given inline, so a following bare token is
                        // not attached to this name.
                        Parameter = null;
                        break;
                }
            }
            // In case a parameter is still waiting
            if (Parameter != null)
            {
                // For example, a trailing -verbose stores verbose=true.
                if (!Parameters.ContainsKey(Parameter))
                    Parameters.Add(Parameter, "true");
            }
        }

        public string TryGetParamValue(string param, string defaultValue)
        {
            // StringDictionary keys are case-insensitive, so Out also finds a parameter given as
            // -out.
            return Items.ContainsKey(param) ? Items[param] : defaultValue;
        }

        public string TryGetParamValue(string[] @params, string defaultValue)
        {
            // The first name in array order that is present wins, so callers can pass aliases such
            // as a short and a long form.
            foreach (var item in @params)
            {
                if (Items.ContainsKey(item))
                    return Items[item];
            }

            return defaultValue;
        }

        public bool IsParamDefined(string param)
        {
            return Items.ContainsKey(param);
        }

        #region Static stuff

        public static void WriteApplicationHeaderToConsole()
        {
            Console.WriteLine(MyProject.Application.Info.Title);
            Console.WriteLine($"{MyProject.Application.Info.Version.Major}.{MyProject.Application.Info.Version.Minor}.{MyProject.Application.Info.Version.Build}");
            Console.WriteLine(MyProject.Application.Info.Copyright);
            Console.WriteLine();
        }

        public static void WriteExceptionToConsole(Exception ex)
        {
            Console.ForegroundColor = ConsoleColor.Red;
            Console.WriteLine("Error during operation:");
            Console.WriteLine(ex.Message);
            // Resets the colours so that later console output is not red.
            Console.ResetColor();
        }

        public static void ShowNewConsole()
        {
            // Win32 AllocConsole gives the process a new console and fails if it already has one;
            // its boolean result is not checked here.
            CommandLineParser.NativeMethods.AllocConsole();
        }

        class NativeMethods
        {
            [System.Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint = "AllocConsole")]
            public static extern bool AllocConsole();
        }

        #endregion

    }
}
