/*
 * Argument whose value is a SqlConnectionStringBuilder parsed from the command-line text; a string
 * default is parsed the same way at construction.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;

namespace SeldaRio.CommandLine
{
    public class SqlConnectionStringCmdArgument : GenericCmdArgumentBase<SqlConnectionStringBuilder>
    {
        public SqlConnectionStringCmdArgument(String name) : base(name) { }
        public SqlConnectionStringCmdArgument(String Name, SqlConnectionStringBuilder DefaultValue) : base(Name, DefaultValue) { }
        /// <summary>
        /// The string default is parsed immediately, so a malformed default throws from the
        /// constructor.
        /// </summary>
        public SqlConnectionStringCmdArgument(String Name, String DefaultValue) : base(Name, new SqlConnectionStringBuilder(DefaultValue)) { }

        protected override void DoParse(string Argument)
        {
            // remove outter quotes if any;
            if(Argument.StartsWith("\"")){
                // CommandLineParser keeps quotes in the value, so they are stripped here. Each end
                // is handled separately, so a value with only a leading quote loses just that one.
                Argument = Argument.Substring(1);
            }

            if (Argument.EndsWith("\""))
            {
                Argument = Argument.Remove(Argument.Length - 1);
            }

            // The builder throws ArgumentException for text that is not a valid connection string.
            Value = new SqlConnectionStringBuilder(Argument);
        }

        public override string GetHelpText()
        {
            if (isOptional)
            {
                return "Name: " + Name + GetAliasHelpText() + "\r\n(Optional), Sql Connection String" + "\r\n" + Description;
            }
            else
            {
                return "Name: " + Name + GetAliasHelpText() + "\r\n(Required), Sql Connection String" + "\r\n" + Description;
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
