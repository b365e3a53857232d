/*
 * Two argument types for times: DateCmdArgument parses with DateTime.Parse and TimespanCmdArgument
 * with TimeSpan.Parse. Each first drops a leading and a trailing double quote that
 * CommandLineParser leaves in quoted values. DateTime.Parse uses the current culture, so the
 * accepted date formats depend on the machine's settings.
 */
using System;
using System.Collections.Generic;

namespace SeldaRio.CommandLine
{
    public class DateCmdArgument : GenericCmdArgumentBase<DateTime>
    {
        public DateCmdArgument(String name) : base(name) { }
        public DateCmdArgument(String Name, DateTime DefaultValue) : base(Name, DefaultValue) { }

        protected override void DoParse(string Argument)
        {
            // A null argument, from a name given without a value, leaves Value unchanged instead
            // of throwing.
            if (Argument != null)
            {
                // remove outter quotes if any;
                if (Argument.StartsWith("\""))
                {
                    Argument = Argument.Substring(1);
                }

                if (Argument.EndsWith("\""))
                {
                    Argument = Argument.Remove(Argument.Length - 1);
                }

                // Quoting matters here: in Parse(string) a '-' outside quotes starts a new piece,
                // so an unquoted date written with dashes would be cut at the first dash.
                Value = DateTime.Parse(Argument);
            }
        }

        public override string GetHelpText()
        {
            if (isOptional)
            {
                return "Name: " + Name + GetAliasHelpText() + "\r\n(Optional), Date" + "\r\n" + Description;
            }else
            {
                return "Name: " + Name + GetAliasHelpText() + "\r\n(Required), Date" + "\r\n" + Description;
            }
        }
    }

    public class TimespanCmdArgument : GenericCmdArgumentBase<TimeSpan>
    {
        public TimespanCmdArgument(String name) : base(name) { }
        public TimespanCmdArgument(String Name, TimeSpan DefaultValue) : base(Name, DefaultValue) { }

        /// <summary>
        /// A null argument, from a name given without a value, throws NullReferenceException at
        /// StartsWith.
        /// </summary>
        protected override void DoParse(string Argument)
        {
            // remove outter quotes if any;
            if (Argument.StartsWith("\""))
            {
                Argument = Argument.Substring(1);
            }

            if (Argument.EndsWith("\""))
            {
                Argument = Argument.Remove(Argument.Length - 1);
            }

            // ':' does not split pieces, and only the first ':' after the name separates the
            // value, so -Wait:1:30:00 gives Value 1 hour 30 minutes.
            Value = TimeSpan.Parse(Argument);
        }

        public override string GetHelpText()
        {
            if (isOptional)
            {
                return "Name: " + Name + GetAliasHelpText() + "\r\n(Optional), Timespan" + "\r\n" + Description;
            }
            else
            {
                return "Name: " + Name + GetAliasHelpText() + "\r\n(Required), Timespan" + "\r\n" + Description;
            }
        }
    }
}
