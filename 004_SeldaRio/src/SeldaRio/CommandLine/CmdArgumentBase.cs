/*
 * Base for one named command-line argument: holds its name, aliases, description and optional or
 * required status, builds help text, and tracks whether it was present. Parse strips one pair of
 * surrounding quotes, hands the text to the subclass's DoParse, marks the argument present, then
 * runs Validate. A failure at either step is rethrown as an ArgumentException carrying the
 * argument name. Reset clears presence so the object can be reused.
 */
using System;

namespace SeldaRio.CommandLine
{
    public abstract class CmdArgumentBase
    {
        private string _Description;
        public string Description
        {
            get { return _Description; }
            set { _Description = value; }
        }

        private string _Name;
        public string Name
        {
            get { return _Name; }
            set { _Name = value; }
        }

        private string[] _Aliases;
        public string[] Aliases
        {
            get { return _Aliases; }
            set { _Aliases = value; }
        }

        private bool _isOptional;
        public bool isOptional
        {
            get { return _isOptional; }
            set { _isOptional = value; }
        }

        private bool _wasPresent;
        public bool wasPresent
        {
            get { return _wasPresent; }
        }

        protected abstract void DoParse(string Argument);

        public CmdArgumentBase(string name)
        {
            // Defaults: optional, no aliases, not yet seen.
            Aliases = null;
            isOptional = true;
            _wasPresent = false;
            _Name = name;
        }

        public virtual string GetHelpText()
        {
            string txt;
            if (isOptional)
                txt = "Name " + Name + GetAliasHelpText() + "\r\n(Optional)\r\n" + Description;
            else
                txt = "Name " + Name + GetAliasHelpText() + "\r\n(Required)\r\n" + Description;

            return txt;
        }

        protected virtual void Validate()
        {
            return;
        }

        internal virtual void Parse(string Argument)
        {
            try
            {
                // A value wrapped in double quotes or in single quotes loses one pair, so "a b"
                // becomes a b; mixed quotes are kept.
                if (Argument.StartsWith("\"") & Argument.EndsWith("\""))
                {
                    Argument = Argument.Substring(1, Argument.Length - 2);
                }
                else if (Argument.StartsWith("'") & Argument.EndsWith("'"))
                {
                    Argument = Argument.Substring(1, Argument.Length - 2);
                }

                DoParse(Argument);
                // Set only after DoParse succeeds, so a failed parse leaves presence unchanged.
                _wasPresent = true;
            }
            catch (Exception ex)
            {
                throw new ArgumentException(string.Format("Failed to parse value for argument '{0}'", Name), Name, ex);
            }

            try
            {
                // Validate runs after presence is set, so overrides can read wasPresent.
                Validate();
            }
            catch (Exception ex)
            {
                // The inner message is copied into the new text so the cause shows without
                // unwrapping.
                throw new ArgumentException(string.Format("Failed to validate value for argument '{0}': {1}", Name, ex.Message), Name, ex);
            }
        }

        protected string GetAliasHelpText()
        {
            string txt;
            if (Aliases != null && Aliases.Length > 0)
            {
                txt = "\r\nAlias: ";
                foreach (string s in Aliases)
                    txt += s + ";";
                // Drops the trailing separator: aliases v and verb give \r\nAlias: v;verb.
                txt = txt.Remove(txt.Length - 1);
                return txt;
            }
            else
            {
                return "";
            }
        }

        public override string ToString()
        {
            return Name;
        }

        internal virtual void Reset()
        {
            _wasPresent = false;
        }

        /// <summary>
        /// wasPresent has no setter, so subclasses change presence through this.
        /// </summary>
        protected virtual void SetWasPresent(bool wasPresent)
        {
            this._wasPresent = wasPresent;
        }
    }
}
