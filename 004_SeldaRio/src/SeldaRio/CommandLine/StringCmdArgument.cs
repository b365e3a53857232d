/*
 * Argument that keeps the text as given, including any quotes CommandLineParser left in it.
 */
using System;

namespace SeldaRio.CommandLine
{
    public class StringCmdArgument : GenericCmdArgumentBase<String>
    {
        public StringCmdArgument(String name) : base(name) { }
        public StringCmdArgument(String Name, String DefaultValue) : base(Name, DefaultValue) { }

        protected override void DoParse(string Argument)
        {
            // A name given without '=' or ':' arrives here as null, so Value can be null even
            // after the argument appears; ToString then prints <NULL>.
            Value = Argument;
        }

        public override string GetHelpText()
        {
            if (isOptional)
            {
                return "Name: " + Name + GetAliasHelpText() + "\r\n(Optional), String Text" + "\r\n" + Description;
            }else
            {
                return "Name: " + Name + GetAliasHelpText() + "\r\n(Required), String Text" + "\r\n" + Description;
            }
        }

        public override string ToString()
        {
            if (Value != null)
            {
                return this.Name + ": " + this.Value.ToString();
            }else
            {
                return this.Name + ": <NULL>";
            }
        }
    }
}
