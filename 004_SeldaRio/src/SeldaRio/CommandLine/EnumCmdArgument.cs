/*
 * Command-line argument holding a value of enum type T. The generic parameter is unconstrained, so
 * both constructors throw InvalidConstraintException when T is not an enum. Parsing goes through
 * Enum.Parse, and the help text lists the enum's names.
 */
using System;

namespace SeldaRio.CommandLine
{
    public class EnumCmdArgument<T> : GenericCmdArgumentBase<T>
    {
        public EnumCmdArgument(String Name) : base(Name) {
            if (!typeof(T).IsEnum)
            {
                throw new System.Data.InvalidConstraintException("The Type for Enumeration Command arguments must be an Enumeration");
            }
        }

        public EnumCmdArgument(String Name, T DefaultValue) : base(Name, DefaultValue) {
            if(!typeof(T).IsEnum)
            {
                throw new System.Data.InvalidConstraintException("The Type for Enumeration Command arguments must be an Enumeration");
            }
        }

        protected override void DoParse(string Argument)
        {
            // This Enum.Parse overload is case-sensitive, also accepts numeric strings and
            // comma-separated names, and throws ArgumentException for an unknown name.
            Value = (T)Enum.Parse(typeof(T),Argument);
        }

        public override string GetHelpText()
        {
            if (isOptional)
            {
                return "Name: " + Name + GetAliasHelpText() + "\r\n(Optional), Enumeration" + GetEnumValues() + "\r\n" + Description;
            }else
            {
                return "Name: " + Name + GetAliasHelpText() + "\r\n(Required), Enumeration" + GetEnumValues() + "\r\n" + Description;
            }
        }

        private string GetEnumValues()
        {
            // Each name is prefixed with ", ", so names Red and Green give ", Red, Green", which
            // reads straight after "Enumeration" in the help text.
            String returnString = "";
            foreach (String s in Enum.GetNames(typeof(T)))
            {
                returnString = returnString + ", " + s;
            }

            return returnString;
        }
    }
}
