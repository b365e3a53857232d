using System;
using System.Configuration;
using System.IO;
using System.Reflection;

namespace SeldaRio.BatchXpert.Environment
{
    /// <summary>
    /// Folders and version of the installation. The installation folder is the setting "InstallationPath"
    /// (appSettings of the program's .config, or the environment variable BX_INSTALLATION_PATH) and defaults to
    /// the folder of the running program. Data, log, backup, sync and report template folders lie under the data
    /// folder: the setting "DataPath" (or BX_DATA_PATH), by default the user's local application data folder.
    /// Every folder is returned with a trailing separator, except GetVelvibexBinPath.
    /// </summary>
    public static class BxInstallation
    {
        public static string GetBatchXpertPath()
        {
            return WithSeparator(GetSetting("InstallationPath", "BX_INSTALLATION_PATH") ?? AppDomain.CurrentDomain.BaseDirectory);
        }

        public static string GetBatchXpertVersion()
        {
            return Assembly.GetExecutingAssembly().GetName().Version.ToString();
        }

        /// <summary>
        /// The "Tools/Commandline Tools" folder of the installation where it exists, else the installation folder.
        /// </summary>
        public static string GetBatchXpertCommandLineToolsPath()
        {
            return SubFolderOrInstallation("Tools", "Commandline Tools");
        }

        public static string GetBatchXpertDataBaseUpdatePath()
        {
            return WithSeparator(Path.Combine(GetBatchXpertPath(), "DataBase", "Update"));
        }

        /// <summary>
        /// The folder of the SCADA runtime programs: the setting "VelvibexBinPath" (or BX_VELVIBEX_BIN_PATH),
        /// else the installation folder. No trailing separator.
        /// </summary>
        public static string GetVelvibexBinPath()
        {
            return (GetSetting("VelvibexBinPath", "BX_VELVIBEX_BIN_PATH") ?? GetBatchXpertPath()).TrimEnd(Path.DirectorySeparatorChar, '\\');
        }

        public static string GetS7BackupPath()
        {
            return WithSeparator(Path.Combine(GetBatchXpertPath(), "Tools", "S7 Backup"));
        }

        public static bool isS7BackupInstalled()
        {
            return Directory.Exists(GetS7BackupPath());
        }

        public static string GetBatchXpertSDKPath()
        {
            return WithSeparator(Path.Combine(GetBatchXpertPath(), "SDK"));
        }

        public static bool isBatchXpertSDKInstalled()
        {
            return Directory.Exists(GetBatchXpertSDKPath());
        }

        public static string GetDataPath()
        {
            string data = GetSetting("DataPath", "BX_DATA_PATH") ??
                Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData), "BatchXpert");
            return WithSeparator(data);
        }

        public static string GetLogfilePath()
        {
            return WithSeparator(Path.Combine(GetDataPath(), "Log"));
        }

        public static string GetBatchXpertDataBaseBackupPath()
        {
            return WithSeparator(Path.Combine(GetDataPath(), "Backup"));
        }

        public static string GetDataSyncPath()
        {
            return WithSeparator(Path.Combine(GetDataPath(), "Sync"));
        }

        public static string GetFilebasedReportTemplatePath()
        {
            return WithSeparator(Path.Combine(GetDataPath(), "Report Templates"));
        }

        private static string GetSetting(string appSetting, string environmentVariable)
        {
            string value = ConfigurationManager.AppSettings[appSetting];
            if (string.IsNullOrEmpty(value)) value = System.Environment.GetEnvironmentVariable(environmentVariable);
            return string.IsNullOrEmpty(value) ? null : value;
        }

        private static string SubFolderOrInstallation(params string[] subFolders)
        {
            string folder = Path.Combine(GetBatchXpertPath(), Path.Combine(subFolders));
            return Directory.Exists(folder) ? WithSeparator(folder) : GetBatchXpertPath();
        }

        private static string WithSeparator(string folder)
        {
            return folder.EndsWith(Path.DirectorySeparatorChar.ToString()) || folder.EndsWith("\\") ? folder : folder + Path.DirectorySeparatorChar;
        }
    }
}
