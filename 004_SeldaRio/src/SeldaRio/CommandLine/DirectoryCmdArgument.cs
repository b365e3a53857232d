/*
 * Command-line argument whose value is a DirectoryInfo built from the given path, plus its help
 * text.
 */
using System;
using System.IO;

namespace SeldaRio.CommandLine
{
    public class DirectoryCmdArgument : GenericCmdArgumentBase<DirectoryInfo>
    {
        public DirectoryCmdArgument(String Name) : base(Name) { }
        public DirectoryCmdArgument(String name, DirectoryInfo DefaultValue) : base(name,DefaultValue) { }

        protected override void DoParse(string Argument)
        {
            // DirectoryInfo only records the path, so the directory need not exist; a null, empty
            // or invalid path throws from the constructor.
            Value = new DirectoryInfo(Argument);
        }

        public override string GetHelpText()
        {
            if (isOptional)
            {
                return "Name: " + Name + GetAliasHelpText() + "\r\n(Optional), Directory Path" + "\r\n" + Description;
            }else
            {
                return "Name: " + Name + GetAliasHelpText() + "\r\n(Required), Directory Path" + "\r\n" + Description;
            }
        }
    }
}
