/*
 * Backs up a folder tree file by file into the element's archive folder, each entry keyed by its
 * path below the root. It restores either into a chosen directory, always overwriting, or into the
 * original folder as the RestoreAction says. Both restores go through Extract, which turns the
 * archive's '/' back into the platform separator.
 */
using System.ComponentModel;
using System.Drawing.Design;
using System.IO;
using System.IO.Compression;
using System.Windows.Forms.Design;
using SeldaRio.BatchXpert.Backup.Core;

namespace SeldaRio.BatchXpert.Backup.BackupElements
{
    /// <summary>
    /// A folder with all its files and subfolders.
    /// </summary>
    public class CustomDirectoryBackup : BackupBase
    {
        public CustomDirectoryBackup() : base("Directory")
        {
            // Backup needs this set to an existing folder.
            Directory = "";
        }

        [Editor(typeof(FolderNameEditor), typeof(UITypeEditor))]
        public string Directory { get; set; }

        internal override void Backup(ZipArchive archive)
        {
            DirectoryInfo root = new DirectoryInfo(Directory);
            if (!root.Exists) throw new DirectoryNotFoundException("The folder '" + Directory + "' of '" + Metadata.Name + "' does not exist");
            // This is the length of the root's full path plus one separator, so Substring leaves
            // the relative path. For root C:\Data (7 characters) the cut is at 8, and
            // C:\Data\a\b.txt becomes a\b.txt. TrimEnd makes a root given with a trailing
            // separator count the same.
            int rootLength = root.FullName.TrimEnd(Path.DirectorySeparatorChar).Length + 1;
            foreach (FileInfo file in root.GetFiles("*", SearchOption.AllDirectories))
            {
                AddFile(archive, file.FullName.Substring(rootLength), file.FullName);
            }
        }

        internal override void RestoreToDirectory(ZipArchive archive, string directory)
        {
            Extract(archive, directory, RestoreAction.Overwrite);
        }

        internal override void RestoreToOriginalLocation(ZipArchive archive, RestoreAction action)
        {
            DirectoryInfo root = new DirectoryInfo(Directory);
            // Only the folder's contents are deleted, not the folder, so afterwards it holds just
            // the extracted files.
            if (action == RestoreAction.ReplaceExisting && root.Exists)
            {
                foreach (FileInfo file in root.GetFiles()) file.Delete();
                foreach (DirectoryInfo folder in root.GetDirectories()) folder.Delete(true);
            }
            Extract(archive, Directory, action);
        }

        private void Extract(ZipArchive archive, string directory, RestoreAction action)
        {
            foreach (var entry in GetEntries(archive))
            {
                string file = Path.Combine(directory, entry.Key.Replace('/', Path.DirectorySeparatorChar));
                // With Restore, a file already present is kept as it is.
                if (action == RestoreAction.Restore && File.Exists(file)) continue;
                ExtractEntry(entry.Value, file);
            }
        }
    }
}
