using System;
using System.IO;
using SeldaRio.BatchXpert.Backup.BackupElements;
using SeldaRio.BatchXpert.Configuration;
using SeldaRio.BatchXpert.Environment;
using SeldaRio.Logging;

namespace SeldaRio.BatchXpert.Backup.Templates
{
    /// <summary>
    /// The suite's databases and the folder of the project file that BatchXpert.config names.
    /// </summary>
    public class FullBatchXpertSystemBackup : ProjectBackupFile
    {
        public FullBatchXpertSystemBackup()
        {
            Metadata.Name = "Full System Backup";
            Filename = BxInstallation.GetBatchXpertDataBaseBackupPath() + "Full System Backup.bxbak";
            BackupElements.Add(new BatchXpertDatabaseBackup());
            BackupElements.Add(new CustomDirectoryBackup { Metadata = { Name = "Project" }, Directory = TemplateFolders.Get(p => p.ProjectPath) });
        }
    }

    /// <summary>The suite's databases.</summary>
    public class DatabaseSystemBackup : ProjectBackupFile
    {
        public DatabaseSystemBackup()
        {
            Metadata.Name = "Database Backup";
            Filename = BxInstallation.GetBatchXpertDataBaseBackupPath() + "Database Backup.bxbak";
            BackupElements.Add(new BatchXpertDatabaseBackup());
        }
    }

    /// <summary>The folder of the project's visualisation (the one that holds its .gpp file).</summary>
    public class SystemVisuBackup : ProjectBackupFile
    {
        public SystemVisuBackup()
        {
            Metadata.Name = "Visu Backup";
            Filename = BxInstallation.GetBatchXpertDataBaseBackupPath() + "Visu Backup.bxbak";
            BackupElements.Add(new CustomDirectoryBackup { Metadata = { Name = "Visu" }, Directory = TemplateFolders.Get(p => p.GetVisuProjectFile().Directory) });
        }
    }

    /// <summary>The visualisation's runtime folder (named like its .gpp file), where its trends are recorded.</summary>
    public class VisuTrendBackup : ProjectBackupFile
    {
        public VisuTrendBackup()
        {
            Metadata.Name = "Visu Trend Backup";
            Filename = BxInstallation.GetBatchXpertDataBaseBackupPath() + "Visu Trend Backup.bxbak";
            BackupElements.Add(new CustomDirectoryBackup { Metadata = { Name = "Trend" }, Directory = TemplateFolders.Get(p => p.GetVisuProjectDirectory()) });
        }
    }

    internal static class TemplateFolders
    {
        private static readonly Logger Log = new Logger("Backup");

        /// <summary>A folder of the configured project; empty (the backup then fails on it) when there is none.</summary>
        internal static string Get(Func<BatchXpertProjectFile, DirectoryInfo> folder)
        {
            try
            {
                return folder(GeneralBatchXpertSettings.Instance.ProjectFile).FullName;
            }
            catch (Exception ex)
            {
                Log.Warning("No project folder for the backup template: {0}", ex.Message);
                return "";
            }
        }
    }
}
