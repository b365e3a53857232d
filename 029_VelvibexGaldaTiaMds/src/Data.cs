/*
 * Holds one archived sample of a variable: its short ID, timestamp, value and flags, with mutable
 * fields read directly by HistoricalDataProvider when it aggregates and forwards samples.
 */
using System;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mds
{
    internal class Data
    {
        #region fields
        internal short id;
        internal DateTime timeStamp;
        internal double value;
        internal VariableFlags flags;

        #endregion fields

        #region constructors
        internal Data(short id, DateTime timeStamp, double value, VariableFlags flags)
        {
            this.id = id;
            // ToLocalTime leaves a Local timestamp unchanged but treats an Unspecified one as UTC
            // and converts it, so equality later compares local times.
            this.timeStamp = timeStamp.ToLocalTime();
            this.value = value;
            this.flags = flags;
        }
        #endregion constructors

        #region methods
        /// <summary>
        /// An overload only, not an override of object.Equals or GetHashCode, so only direct calls
        /// use it; a null argument throws NullReferenceException, and a NaN value never equals
        /// itself.
        /// </summary>
        public bool Equals(Data data)
        {
            return (this.id == data.id &&
                    this.timeStamp == data.timeStamp &&
                    this.value == data.value &&
                    this.flags == data.flags);
        }

        public override string ToString()
        {
            // Milliseconds are not zero-padded, so 42 ms after 14:03:07 prints as 14:03:07.42 in a
            // culture that uses that time format.
            return this.id + " " + this.timeStamp.ToLongTimeString() + "." + this.timeStamp.Millisecond + " " + this.value + " " + this.flags;
        }
        #endregion methods
    }
}
