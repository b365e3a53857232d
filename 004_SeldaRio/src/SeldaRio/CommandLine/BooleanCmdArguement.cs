/*
 * Boolean flag argument: a value of true or false is parsed, while giving the flag without a value
 * sets the opposite of DefaultValue.
 */
using System;

namespace SeldaRio.CommandLine
{
    public class BooleanCmdArguement : GenericCmdArgumentBase<bool>
    {
        private bool _ValueWasParsed;

        public BooleanCmdArguement(string name)
            : base(name, false)
        {
            _ValueWasParsed = false;
        }

        public BooleanCmdArguement(string name, bool DefaultValue)
            : base(name, DefaultValue)
        {
            _ValueWasParsed = false;
        }

        public override string GetHelpText()
        {
            string txt;
            if (isOptional)
                txt = "Name: " + Name + GetAliasHelpText() + "\r\n(Optional), Boolean Flag\r\n" + Description;
            else
                txt = "Name: " + Name + GetAliasHelpText() + "\r\n(Required), Boolean Flag\r\n" + Description;
            return txt;
        }

        public override string ToString()
        {
            return Name + ": " + Value;
        }

        protected override void SetDefaultValue()
        {
            base.SetDefaultValue();
            // Overrides the base reset so a later bare flag is not mistaken for a parsed one.
            _ValueWasParsed = false;
        }

        protected override void DoParse(string Argument)
        {
            if (string.IsNullOrWhiteSpace(Argument))
            {
                Value = !DefaultValue;
                return;
            }

            // Text other than true or false throws, and the base Parse reports it as a parse
            // failure.
            Value = bool.Parse(Argument);
            _ValueWasParsed = true;
        }

        protected override void Validate()
        {
            // After a null argument the generic Parse restores the default and marks presence
            // before calling here, so a default of false becomes true.
            if (!_ValueWasParsed && wasPresent)
                Value = !DefaultValue;
        }
    }
}
