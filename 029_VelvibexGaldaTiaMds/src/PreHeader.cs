/*
 * Holds the five values of a preheader: format identifier, format version, XML length, header
 * length and a pointer. One constructor parses them from UTF-8 text with whitespace-separated
 * fields in that order; the other takes them as values.
 */
using System;

namespace Velvibex.GaldaTia.Mds
{
    /// <summary>
    /// Structure for all values in the preheader
    /// </summary>
    internal struct PreHeader
    {
        internal string formatIdentifier;
        internal int formatVersion;
        internal int xmlLength;
        internal int headerLength;
        internal long pointer;

        internal PreHeader(byte[] data)
        {
            // Trailing whitespace is trimmed and the text split on any whitespace character, so
            // "ABC 1 200 300 4096   " gives five tokens, while doubled separators yield empty
            // tokens that shift the fields.
            string[] dataArray = System.Text.Encoding.UTF8.GetString(data).TrimEnd(null).Split(null);
            this.formatIdentifier = dataArray[0];
            // Fields use int.Parse and long.Parse with the current culture, so a non-numeric field
            // throws FormatException and fewer than five tokens throw IndexOutOfRangeException.
            this.formatVersion = int.Parse(dataArray[1]);
            this.xmlLength = int.Parse(dataArray[2]);
            this.headerLength = int.Parse(dataArray[3]);
            this.pointer = long.Parse(dataArray[4]);
        }

        internal PreHeader(string formatIdentifier, int formatVersion, int xmlLength, int headerLength, long pointer)
        {
            this.formatIdentifier = formatIdentifier;
            this.formatVersion = formatVersion;
            this.xmlLength = xmlLength;
            this.headerLength = headerLength;
            this.pointer = pointer;
        }
    }
}
