/*
 * Describes one archive with its identifier, display name, data location and storage mode, built
 * either from a configuration DataRow plus a separately supplied URI, from the current row of a
 * database reader, or from plain values. Both row-based constructors chain to the four-argument
 * one. The storage mode text is parsed into StorageMode with Enum.Parse, which is case-sensitive
 * and throws ArgumentException for a name that matches no member. ToString returns the name, so
 * lists and bindings show it.
 */
using System;
using System.Data;

namespace Velvibex.GaldaTia.Mds
{
    /// <summary>
    /// Holds all informations about single archives
    /// </summary>
    internal class ArchiveInfo
    {
        internal Guid Guid { get; private set; }
        internal string Name { get; private set; }
        internal string Uri { get; private set; }
        internal StorageMode StorageMode { get; private set; }

        /// <summary>
        /// Column values are cast directly, so a DBNull or wrongly typed column throws
        /// InvalidCastException. The Guid column must hold GUID text, and the URI comes from the
        /// argument rather than the row.
        /// </summary>
        internal ArchiveInfo(DataRow config, string uri)
            : this(new Guid((string)config["Guid"]), uri,
                   (StorageMode)Enum.Parse(typeof(StorageMode), (string)config["StorageMode"]),
                   (string)config["Name"])
        {}

        /// <summary>
        /// Unlike the DataRow path, the GUID column must already hold a Guid value, and the URI is
        /// read from the DATA_URI column.
        /// </summary>
        internal ArchiveInfo(System.Data.Common.DbDataReader reader)
            : this((Guid)reader["GUID"], (string)reader["DATA_URI"],
            (StorageMode)Enum.Parse(typeof(StorageMode), (string)reader["STORAGE_MODE"]),
            (string)reader["NAME"])
        { }

        internal ArchiveInfo(Guid guid, string uri, StorageMode storageMode, string name)
        {
            this.Name = name;
            this.Guid = guid;
            this.Uri = uri;
            this.StorageMode = storageMode;
        }

        public override string ToString()
        {
            return Name;
        }
    }
}
