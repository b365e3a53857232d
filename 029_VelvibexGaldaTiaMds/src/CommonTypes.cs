/*
 * Binary layouts for the archive's pre-header and header entries, decoded with BitConverter in the
 * machine's byte order.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace Velvibex.GaldaTia.Mds
{
    [StructLayout(LayoutKind.Sequential)]
    public struct PreHeader
    {
        internal string HeaderType;
        internal int Version;

        /// <summary>
        /// Takes exactly 100 bytes: the first 4 decode as the UTF-8 header type and bytes 4 to 7 as
        /// the version.
        /// </summary>
        internal PreHeader(byte[] rawPreHeader)
        {
            if (rawPreHeader == null)
                throw new ArgumentNullException();

            if (rawPreHeader.Length != 100)
                throw new ArgumentException();

            HeaderType = System.Text.Encoding.UTF8.GetString(rawPreHeader, 0, 4);
            Version = BitConverter.ToInt32(rawPreHeader, 4);
        }
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct HeaderEntry : IComparable
    {
        internal short Id;
        internal uint Length;
        internal ulong Offset;

        internal HeaderEntry(short id, uint length, ulong startIndex)
        {
            Id = id;
            Length = length;
            Offset = startIndex;
        }

        /// <summary>
        /// Reads a 14-byte entry: id at byte 0, length at bytes 2 to 5, offset at bytes 6 to 13; a
        /// shorter array makes BitConverter throw.
        /// </summary>
        internal HeaderEntry(byte[] rawHeaderEntry)
        {
            if (rawHeaderEntry == null)
                throw new ArgumentNullException();

            Id = BitConverter.ToInt16(rawHeaderEntry, 0);
            Length = BitConverter.ToUInt32(rawHeaderEntry, 2);
            Offset = BitConverter.ToUInt64(rawHeaderEntry, 6);
            GC.KeepAlive(rawHeaderEntry);
        }

        /// <summary>
        /// Orders entries by Offset alone, so entries with equal offsets compare as 0 whatever
        /// their ids; null sorts first and any object that is not a HeaderEntry throws.
        /// </summary>
        int IComparable.CompareTo(object compareTo)
        {
            if (compareTo == null)
                return 1;

            HeaderEntry? comparand = compareTo as HeaderEntry?;

            if (comparand == null)
                throw new ArgumentException();

            if (Offset > comparand.Value.Offset)
                return 1;
            else if (Offset < comparand.Value.Offset)
                return -1;
            else
                return 0;
        }
    }
}
