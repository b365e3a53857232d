using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Xml;

namespace SeldaRio.BatchXpert.Filesystem.BxSQLUpdate
{
    /// <summary>
    /// A database update package (.bxsql): a zip archive holding the manifest "Update.xml" and the T-SQL script files it
    /// names. The manifest gives the version the package brings the databases to and the scripts in the order they run:
    /// <code>
    /// &lt;SQLUpdate Version="1.0.0.0"&gt;
    ///   &lt;ScriptFile Name="BDE.sql" ExcludeFromTransaction="false" /&gt;
    /// &lt;/SQLUpdate&gt;
    /// </code>
    /// Packages sort by their version, packages of the same version by their file name.
    /// </summary>
    public class SQLUpdateFile : IComparable<SQLUpdateFile>, IComparable
    {
        public const string ManifestName = "Update.xml";

        private readonly List<ScriptFile> _ScriptFiles = new List<ScriptFile>();

        /// <summary>the full path of the package file</summary>
        public string FileName { get; private set; }

        /// <summary>the version the package updates to, e.g. "1.0.0.0"</summary>
        public string UpdateVersion { get; private set; }

        /// <summary>the package's scripts in the order of its manifest</summary>
        public List<ScriptFile> ScriptFiles
        {
            get { return _ScriptFiles; }
        }

        private SQLUpdateFile(string fileName)
        {
            FileName = fileName;
        }

        /// <summary>
        /// Reads a package with all its scripts. Throws FileNotFoundException for a missing file and
        /// InvalidDataException for a file that is no package (no zip, no manifest, a script the manifest names missing).
        /// </summary>
        public static SQLUpdateFile LoadNew(string fileName)
        {
            var file = new FileInfo(fileName);
            if (!file.Exists)
                throw new FileNotFoundException("The update package does not exist", file.FullName);

            var update = new SQLUpdateFile(file.FullName);
            using (var archive = new ZipArchive(file.OpenRead(), ZipArchiveMode.Read))
            {
                ZipArchiveEntry manifestEntry = Entry(archive, ManifestName, file.FullName);
                var manifest = new XmlDocument { XmlResolver = null };
                using (Stream stream = manifestEntry.Open())
                    manifest.Load(stream);

                XmlElement root = manifest.DocumentElement;
                update.UpdateVersion = root.GetAttribute("Version");
                if (string.IsNullOrEmpty(update.UpdateVersion))
                    throw new InvalidDataException(string.Format("The manifest of '{0}' names no version", file.FullName));

                foreach (XmlElement script in root.GetElementsByTagName("ScriptFile"))
                {
                    string name = script.GetAttribute("Name");
                    string content;
                    using (var reader = new StreamReader(Entry(archive, name, file.FullName).Open(), true))
                        content = reader.ReadToEnd();
                    bool exclude = string.Equals(script.GetAttribute("ExcludeFromTransaction"), "true", StringComparison.OrdinalIgnoreCase);
                    update._ScriptFiles.Add(new ScriptFile(update, name, content, exclude));
                }
            }
            return update;
        }

        private static ZipArchiveEntry Entry(ZipArchive archive, string name, string fileName)
        {
            foreach (ZipArchiveEntry entry in archive.Entries)
                if (string.Equals(entry.FullName.Replace('\\', '/'), name.Replace('\\', '/'), StringComparison.OrdinalIgnoreCase))
                    return entry;
            throw new InvalidDataException(string.Format("'{0}' holds no '{1}'", fileName, name));
        }

        public int CompareTo(SQLUpdateFile other)
        {
            if (other == null)
                return 1;
            int result = new Version(UpdateVersion).CompareTo(new Version(other.UpdateVersion));
            return result != 0 ? result : string.Compare(FileName, other.FileName, StringComparison.OrdinalIgnoreCase);
        }

        int IComparable.CompareTo(object obj)
        {
            return CompareTo(obj as SQLUpdateFile);
        }
    }
}
