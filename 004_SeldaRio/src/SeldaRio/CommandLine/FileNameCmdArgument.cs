/*
 * Command-line argument whose value is a FileInfo built from the given path, plus its help text.
 */
using System;
using System.IO;

namespace SeldaRio.CommandLine
{
    public class FileNameCmdArgument : GenericCmdArgumentBase<FileInfo>
    {
        public FileNameCmdArgument(String Name) : base(Name) { }
        public FileNameCmdArgument(String Name, FileInfo DefaultValue) : base(Name, DefaultValue) { }

        protected override void DoParse(string Argument)
        {
            // FileInfo only records the path; the file need not exist and nothing is opened.
            Value = new FileInfo(Argument);
        }

        public override string GetHelpText()
        {
            if (isOptional)
            {
                return "Name: " + Name + GetAliasHelpText() + "\r\n(Optional), Filename" + "\r\n" + Description;
            }else
            {
                return "Name: " + Name + GetAliasHelpText() + "\r\n(Required), Filename" + "\r\n" + Description;
            }
        }
    }
}
