/*
 * Carries one sample for a chart series: its series index, timestamp and value, where null marks
 * an unavailable reading.
 */
using System;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mds
{
    class CurrentValueEventArgs : EventArgs
    {
        internal int SeriesIndex { get; private set; }
        internal DateTime TimeStamp { get; private set; }
        internal object Value { get; private set; }

        internal CurrentValueEventArgs(int seriesIndex, DateTime timeStamp, object value)
        {
            SeriesIndex = seriesIndex;
            TimeStamp = timeStamp;
            Value = value;
        }
    }
}
