/*
 * Holds the from and to times of the latest request as the caller passed them.
 */
using System;

namespace Velvibex.GaldaTia.Mds
{
    internal class CurrentHdRequestParameters
    {
        internal DateTime From;
        internal DateTime To;

        internal CurrentHdRequestParameters(DateTime from, DateTime to)
        {
            From = from;
            To = to;
        }
    }
}
