using System;
using SeldaRio.PLC.S7;

namespace SeldaRio.BatchXpert.PLC.ControlModules
{
    /// <summary>
    /// A named value of a control module in the PLC.
    /// </summary>
    public class CMTag
    {
        public enum EnumTagType
        {
            /// <summary>a bit of the module's status word</summary>
            StatusTag,
            /// <summary>a process value or state</summary>
            ValueTag,
            /// <summary>a setting of the module kept in the PLC</summary>
            ParameterTag
        }

        private readonly S7Value _S7Value;
        private readonly EnumTagType _TagType;

        internal CMTag(S7Value Value, EnumTagType TagType)
        {
            _S7Value = Value;
            _TagType = TagType;
        }

        public string Name
        {
            get { return _S7Value.Name; }
        }

        /// <summary>Boolean, Int16, Int32 or Single as read; Nothing before the first read.</summary>
        public object Value
        {
            get { return _S7Value.Value; }
        }

        public EnumTagType TagType
        {
            get { return _TagType; }
        }

        internal S7Value S7Value
        {
            get { return _S7Value; }
        }

        public override string ToString()
        {
            return Convert.ToString(Value);
        }
    }
}
