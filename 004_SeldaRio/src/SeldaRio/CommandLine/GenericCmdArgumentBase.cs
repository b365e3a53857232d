/*
 * Adds a typed Value and a DefaultValue to the argument base. Parse treats a null argument as the
 * argument given without a value: it needs a default, assigns it, marks presence and validates.
 * Other text goes through the base quote stripping and DoParse. Reset marks the argument absent
 * and restores the default.
 */
using System;

namespace SeldaRio.CommandLine
{
    public abstract class GenericCmdArgumentBase<T> : CmdArgumentBase
    {
        private T _Value;
        public T Value
        {
            get { return _Value; }
            set { _Value = value; }
        }

        private T _DefaultValue;
        public T DefaultValue
        {
            get { return this._DefaultValue; }
        }

        public bool HasDefaultValue
        {
            // For a non-nullable value type such as bool this is always true; for reference types
            // it depends on the default given.
            get { return (DefaultValue != null); }
        }

        public GenericCmdArgumentBase(string name)
            : base(name)
        {
            _DefaultValue = default(T);
        }

        public GenericCmdArgumentBase(string name, T defaultValue)
            : base(name)
        {
            _DefaultValue = default(T);
            _DefaultValue = defaultValue;
            // SetDefaultValue is virtual, so a subclass override runs here before the subclass
            // constructor body.
            SetDefaultValue();
        }

        protected virtual void SetDefaultValue()
        {
            Value = this.DefaultValue;
        }

        internal override void Parse(string Argument)
        {

            if (Argument == null)
            {
                if (!this.HasDefaultValue)
                    throw new ArgumentException(string.Format("Failed to parse value for argument '{0}'", Name), Name);

                SetDefaultValue();
                SetWasPresent(true);
                try
                {
                    Validate();
                }
                catch (Exception ex)
                {
                    throw new ArgumentException(string.Format("Failed to validate value for argument '{0}': {1}", Name, ex.Message), Name, ex);
                }
            }
            else
            {
                base.Parse(Argument);
            }
        }

        internal override void Reset()
        {
            SetWasPresent(false);
            SetDefaultValue();
        }
    }
}
