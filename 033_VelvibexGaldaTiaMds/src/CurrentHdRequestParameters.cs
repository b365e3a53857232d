/*
 * Holds the from and to bounds of a time-range request, stored exactly as given without ordering
 * checks.
 */
using System;
using System.Linq;

namespace Velvibex.GaldaTia.Mds
{
    internal class CurrentHdRequestParameters
    {
        internal DateTime From;
        internal DateTime To;

        internal CurrentHdRequestParameters(DateTime from, DateTime to)
        {
            this.From = from;
            this.To = to;
        }
    }
}
