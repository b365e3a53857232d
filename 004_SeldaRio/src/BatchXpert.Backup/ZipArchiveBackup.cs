using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.IO.Compression;
using System.Xml.Serialization;
using SeldaRio.BatchXpert.Backup.Core;
using SeldaRio.Logging;

namespace SeldaRio.BatchXpert.Backup
{
    /// <summary>
    /// A zip archive (Filename) that holds the data of its backup elements, each in a folder of its own. While
    /// a backup or restore runs, Status and Progress tell how far it is (read by UI.ProjectBackupStatusDialog).
    /// </summary>
    public class ZipArchiveBackup : BackupBase
    {
        private static readonly Logger Log = new Logger("Backup");

        public ZipArchiveBackup() : base("Backup")
        {
            BackupElements = new List<BackupBase>();
        }

        public string Filename { get; set; }

        [Browsable(false)]
        public List<BackupBase> BackupElements { get; set; }

        [XmlIgnore]
        [Browsable(false)]
        public string Status { get; private set; }

        /// <summary>0 to 100</summary>
        [XmlIgnore]
        [Browsable(false)]
        public int Progress { get; private set; }

        [XmlIgnore]
        [Browsable(false)]
        public bool IsBusy { get; private set; }

        /// <summary>Jobs that have ended, and those of them a status dialog has shown the end of.</summary>
        internal int JobsEnded;
        internal int JobsReported;

        /// <summary>Writes every element into a new archive at Filename (its folder is created when missing).</summary>
        public void MakeBackup()
        {
            if (string.IsNullOrEmpty(Filename)) throw new InvalidOperationException("no file name for the backup given");
            RunJob(() =>
            {
                string target = Path.GetFullPath(Filename);
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                string temp = target + ".tmp";
                try
                {
                    using (ZipArchive archive = ZipFile.Open(temp, ZipArchiveMode.Create))
                    {
                        int number = 0;
                        foreach (BackupBase element in BackupElements)
                        {
                            number++;
                            element.ArchiveFolder = number.ToString("00") + " " + SafeName(element.Metadata.Name);
                            Report("Backing up " + element.Metadata.Name, number - 1);
                            element.Backup(archive);
                        }
                        OnBackupWritten(archive);
                    }
                    if (File.Exists(target)) File.Delete(target);
                    File.Move(temp, target);
                    Log.Info("Backup written to " + target);
                }
                finally
                {
                    if (File.Exists(temp)) File.Delete(temp);
                }
            });
        }

        /// <summary>Writes every restorable element into a folder of its name below the directory.</summary>
        public void RestoreToDirectory(string directory)
        {
            RunRestore((archive, element) => element.RestoreToDirectory(archive, Path.Combine(directory, SafeName(element.Metadata.Name))));
        }

        public void RestoreToOriginalLocation(RestoreAction action)
        {
            RunRestore((archive, element) => element.RestoreToOriginalLocation(archive, action));
        }

        /// <summary>Called once all elements are in the archive, before it is closed.</summary>
        protected virtual void OnBackupWritten(ZipArchive archive)
        {
        }

        private void RunRestore(Action<ZipArchive, BackupBase> restore)
        {
            RunJob(() =>
            {
                using (ZipArchive archive = ZipFile.OpenRead(Filename))
                {
                    int number = 0;
                    foreach (BackupBase element in BackupElements)
                    {
                        Report("Restoring " + element.Metadata.Name, number++);
                        element.UpdateCanRestore(archive);
                        if (element.CanRestore) restore(archive, element);
                        else Log.Warning("The backup holds no data of '{0}'", element.Metadata.Name);
                    }
                }
            });
        }

        private void RunJob(Action job)
        {
            IsBusy = true;
            try
            {
                job();
                Report("Done", BackupElements.Count);
            }
            catch (Exception ex)
            {
                Status = ex.Message;
                throw;
            }
            finally
            {
                IsBusy = false;
                System.Threading.Interlocked.Increment(ref JobsEnded);
            }
        }

        private void Report(string status, int elementsDone)
        {
            Status = status;
            Progress = BackupElements.Count == 0 ? 100 : 100 * elementsDone / BackupElements.Count;
        }

        private static string SafeName(string name)
        {
            foreach (char c in Path.GetInvalidFileNameChars()) name = name.Replace(c, '_');
            return name.Replace('\\', '_').Replace(':', '_');
        }
    }
}
