/*
 * Predefined optional boolean argument named Help, also matched as "?" or "help", defaulting to
 * false.
 */
using System;

namespace SeldaRio.CommandLine
{
    public class HelpCmdArgument : BooleanCmdArguement
    {
        public HelpCmdArgument() : base("Help", false) {
            isOptional = true;
            Aliases = new String[] { "?", "help" };
            Description = "Show description and commandline usage of this application";
        }

    }
}
