/*
 * Turns a command line into values on a list of registered CmdArgumentBase objects and checks that
 * required ones were given. Callers add argument objects to Arguments, then call a Parse overload,
 * or DefaultCmdLineHandling, which parses the process's own command line. Each overload first
 * resets every argument and splits the input into name/value pieces. It hands each piece to
 * ArgumentFound, which calls Parse on every argument whose name or alias matches, and at the end
 * it throws if a non-optional argument was never present. PrintHelp and GetUsageString describe
 * the same list for the user, and the static helpers wrap the whole sequence for a one-off array
 * of arguments.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace SeldaRio.CommandLine
{
    public class CommandLineParser
    {
        //--------------------------------------------
        //  Members
        //--------------------------------------------
        private List<CmdArgumentBase> _Arguments;
        /// <summary>
        /// When false, which is the constructor's setting, names and aliases are compared after
        /// ToLower, so "-NAME" matches an argument named "Name".
        /// </summary>
        private bool _CaseSensitive;
        //--------------------------------------------
        //  Constructor
        //--------------------------------------------
        public CommandLineParser()
        {
            _Arguments = new List<CmdArgumentBase>();
            CaseSensitive = false;
        }
        //--------------------------------------------
        //  Properties
        //--------------------------------------------
        public List<CmdArgumentBase> Arguments
        {
            // Returns the live list itself, so callers register arguments by adding to it.
            // Registration order is kept: help output, the usage string and the required-argument
            // check all walk the list in this order, so the first missing required argument is the
            // one reported.
            get { return _Arguments; }
        }

        public bool CaseSensitive
        {
            get { return _CaseSensitive; }
            set { _CaseSensitive = value; }
        }
        //--------------------------------------------
        //  Methods
        //--------------------------------------------
        public List<CmdArgumentBase> DefaultCmdLineHandling()
        {
            // Environment.CommandLine holds the whole line including the program path.
            // Parse(string) drops the text before the first separator, and a quoted path such as
            // "C:\app\x.exe" -v is dropped whole because its backslashes fall inside quotes.
            return DefaultCmdLineHandling(Environment.CommandLine);
        }

        public List<CmdArgumentBase> DefaultCmdLineHandling(String commandline)
        {
            return Parse(commandline);
        }

        public List<CmdArgumentBase> Parse(String commandline)
        {
            StringBuilder str = new StringBuilder();
            // Marks that no separator has been seen yet; text before the first one is thrown away
            // rather than treated as an argument.
            bool firstpass = true;
            // Either quote character toggles this, so a double quote can be closed by a single
            // quote; separators between them are kept as text.
            bool quotationopen = false;

            //default arg reset
            ResetArguments();

            foreach (char currChar in commandline.ToCharArray())
            {
                // Quote characters are not separators, so they fall through to the else branch
                // below and are appended; values keep their quotes, which the SQL, date and
                // timespan argument types strip again.
                if (currChar.ToString() == "\"" | currChar.ToString() == "'")
                {
                    quotationopen = !quotationopen;
                }

                // '|' binds tighter than '&&', so this reads as outside quotes AND one of the
                // three separators. Example: x.exe -Name=Bob /v gives "x.exe " (dropped), then
                // "Name=Bob " here and "v" after the loop. A '-' or '\' outside quotes also splits
                // a value.
                if (!quotationopen && currChar.ToString() == "/" | currChar.ToString() == "\\" | currChar.ToString() == "-")
                {
                    if (!firstpass)
                    {
                        ArgumentFound(str.ToString());
                    }
                    else
                    {
                        firstpass = false;
                    }

                    str.Clear();
                }else
                {
                    str.Append(currChar);
                }
            }
            // The last piece has no separator after it, so it is passed here; if the input held no
            // separator at all, the whole line, possibly empty, is passed as one piece.
            ArgumentFound(str.ToString());
            // Runs after all pieces are matched, so it throws ArgumentNullException for a required
            // argument that none of them named.
            CheckRequiredParameters();
            return Arguments;
        }

        public List<CmdArgumentBase> Parse(IEnumerable<String> commandline)
        {
            ResetArguments();

            foreach (string currString in commandline)
            {
                // Empty strings are skipped. Others lose one leading separator if present and are
                // passed whole otherwise, with no quote handling and no dropping of a first item.
                if (currString.Length > 0)
                {
                    char firstChar = currString[0];
                    if (firstChar.ToString() == "/" | firstChar.ToString() == "\\" | firstChar.ToString() == "-")
                    {
                        ArgumentFound(currString.Substring(1));
                    }else
                    {
                        ArgumentFound(currString);
                    }
                }
            }

            CheckRequiredParameters();
            return Arguments;
        }
        //--------------------------------------------
        //  helper methodes
        //--------------------------------------------
        private void ArgumentFound(String argument)
        {
            // separator für name und value der Argumente
            int seperatorLocation = argument.IndexOf("=");
            // The earlier of '=' and ':' splits name from value: "Path=C:\x" gives name Path and
            // value C:\x; "Time:10:00" gives name Time and value 10:00. A ':' at index 0 is
            // ignored when '=' exists.
            if (seperatorLocation < 0)
            {
                seperatorLocation = argument.IndexOf(":");
            }else if (argument.IndexOf(":") > 0)
            {
                seperatorLocation = Math.Min(seperatorLocation, argument.IndexOf(":"));
            }
            
            String argumentname = argument.Trim();
            // Stays null when there is no separator or it sits at index 0, as in "=x"; Parse then
            // receives null and the whole trimmed piece is the name. Trimming also drops the space
            // left before the next separator.
            String argumentvalue = null;

            //extract Name and Value of argument
            if (seperatorLocation > 0 && seperatorLocation + 1 <= argument.Length)
            {
                argumentname = argument.Substring(0, seperatorLocation).Trim();
                argumentvalue = argument.Substring(seperatorLocation + 1).Trim();
            }
            
            //zuweisung von argument und value zu den entsprechenden CmdArgumenten
            foreach (CmdArgumentBase currArgument in Arguments)
            {
                // Every registered argument is checked, so two arguments sharing a name or alias
                // both receive the value; a piece that matches nothing is ignored without error.
                bool NameIsEqual;

                if(!CaseSensitive)
                {
                    NameIsEqual = (currArgument.Name.ToLower()==argumentname.ToLower());
                }else
                {
                    NameIsEqual = currArgument.Name == argumentname;
                }

                if (NameIsEqual)
                {
                    currArgument.Parse(argumentvalue);
                }else if (currArgument.Aliases != null)
                {
                    foreach (String alias in currArgument.Aliases)
                    {
                        bool ArgumentIsEqual;
                        if(!CaseSensitive)
                        {
                            ArgumentIsEqual = (alias.ToLower() == argumentname.ToLower());
                        }else 
                        { 
                            ArgumentIsEqual = (alias == argumentname);
                        }

                        if (ArgumentIsEqual)
                        {
                            currArgument.Parse(argumentvalue);
                            // Stops at the first matching alias, so one piece parses into a given
                            // argument at most once; a name match above already skips the alias
                            // loop.
                            break;
                        }
                    }
                }

            }
        }

        private void CheckRequiredParameters()
        {
            foreach (CmdArgumentBase currArgument in Arguments)
            {
                // The first argument in list order that is neither optional nor marked present
                // aborts with ArgumentNullException, whose ParamName is the argument's name.
                if(!(currArgument.isOptional | currArgument.wasPresent))
                throw new ArgumentNullException(currArgument.Name,"Argument "+currArgument.Name+" missing");
            }
        }

        private void ResetArguments()
        {
            // Both Parse overloads call this first, so every argument's Reset runs before any new
            // value is matched.
            foreach (CmdArgumentBase arg in Arguments)
            {
                arg.Reset();
            }
            
        }

        //--------------------------------------------
        //  commandline handling
        //--------------------------------------------
        public void PrintHelp()
        {
            Console.ForegroundColor = ConsoleColor.Cyan;
            // Header fields come from My.MyProject.Application.Info; the colour is reset before
            // the rest is written.
            Console.WriteLine(My.MyProject.Application.Info.Title);
            Console.WriteLine(My.MyProject.Application.Info.Version);
            Console.WriteLine(My.MyProject.Application.Info.Copyright);
            Console.ResetColor();
			Console.WriteLine();
            Console.WriteLine(My.MyProject.Application.Info.Description);
            Console.WriteLine("---------------------------------");
            Console.WriteLine("Arguments may be passed in as follows:");
            Console.WriteLine("The \"=Value\" is optional and not required for Switches or Flags");
            Console.WriteLine("Arguments my start with '-', '/' or '\\' and the value is separated by an '=' or ':'");
            Console.WriteLine("Values should always be enclosed by double quotation marks");
            Console.WriteLine("   -Argument=Value");
            Console.WriteLine("   /Argument=Value");
            Console.WriteLine("   \\Argument=Value");
            Console.WriteLine();
            Console.WriteLine("Commandline Usage:");
            Console.WriteLine(this.GetUsageString());
            Console.WriteLine("---------------------------------");
            Console.WriteLine();

            // Each argument contributes its own GetHelpText, in registration order.
            foreach (CmdArgumentBase currArgument in Arguments)
            {
                Console.WriteLine(currArgument.GetHelpText());
                Console.WriteLine();
            }

        }

        private  String GetUsageString()
        {
            StringBuilder usage = new StringBuilder();
            
            // Example: a required Name and an optional Help give "-Name [-Help] ", with a trailing
            // space.
            foreach (CmdArgumentBase arg in this.Arguments)
            {
                if(arg.isOptional)
                {
                    usage.Append("[");
                    usage.Append("-");
                    usage.Append(arg.Name);
                    usage.Append("]");
                    usage.Append(" ");
                }else
                {
                    usage.Append("-");
                    usage.Append(arg.Name);
                    usage.Append(" ");
                }
                    
            }
            return usage.ToString();
        }
        //--------------------------------------------
        //  static helper function
        //--------------------------------------------
        public static List<CmdArgumentBase> DefaultCmdLineHandling(CmdArgumentBase[] CmdArguments)
        {
            // A new parser starts case-insensitive. The given objects are added by reference, so
            // the returned list and the caller's array hold the same argument instances with their
            // parsed values.
            CommandLineParser parser = new CommandLineParser();
            foreach (CmdArgumentBase currArgument in CmdArguments)
            {
                parser.Arguments.Add(currArgument);
            }

            // Its return value is the same Arguments list returned below.
            parser.DefaultCmdLineHandling();
            return parser.Arguments;
        }

        public static List<CmdArgumentBase> DefaultCmdLineHandling(String commandline,CmdArgumentBase[] CmdArguments)
        {
            CommandLineParser parser = new CommandLineParser();
            foreach (CmdArgumentBase currArgument in CmdArguments)
            {
                parser.Arguments.Add(currArgument);
            }

            parser.DefaultCmdLineHandling(commandline);
            return parser.Arguments; 
        }
    }
}
