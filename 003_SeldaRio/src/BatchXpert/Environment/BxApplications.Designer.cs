using System.Diagnostics;

namespace SeldaRio.BatchXpert.Environment
{
  public class BxApplications
  {
    public class ProjectAdministrationTool
    {
      public static string ExeFilename
      {
        get
        {
          return BxInstallation.GetBatchXpertPath() + "BatchXpert Project Administration Tool.exe";
        }
      }

      public static string ConstructBackupArguments(string filename, string Template, bool apendDate, bool ShowUI)
      {
        string format = "-backup -dest=\"{0}\" -temp=\"{1}\"" + (apendDate ? " -date" : "") + (ShowUI ? "" : " -noui");
        return string.Format(format, filename, Template);
      }

      public static string ConstructRestorToMachineArguments(string filename, string Items, bool ShowUI)
      {
        string format = "-restore -file=\"{0}\" -items=\"{1}\"" + (ShowUI ? "" : " -noui");
        return string.Format(format, filename, Items);
      }
    }

    public class DatabaseAdministrationTool
    {
      public static string ExeFilename
      {
        get
        {
          return BxInstallation.GetBatchXpertPath() + "BatchXpert DB Administration Tool.exe";
        }
      }

      public static string ConstructUpdateArguments(string sqlConnectionString)
      {
        return string.Format("-u -s=\"{0}\"", sqlConnectionString.Replace("\"", ""));
      }
    }

    public class BatchXpertLauncher
    {
      public static string ExeFilename
      {
        get
        {
          return BxInstallation.GetBatchXpertPath() + "BatchXpert Launcher.exe";
        }
      }
    }

    public class BxRepair
    {
      public static string ExeFilename
      {
        get
        {
          return BxInstallation.GetBatchXpertPath() + "Tools\\Commandline Tools\\SqlRepair.exe";
        }
      }

      public static string ConstructRepairArguments(string ConnectionString, string Database, bool AllowDataloss)
      {
        string format = "-connectionString=\"{0}\" -database=\"{1}\"" + (AllowDataloss ? " -allowDataloss" : "");
        return string.Format(format, ConnectionString.Replace("\"", ""), Database);
      }

      public static string ConstructRepairArguments(string ConnectionString, bool AllowDataloss)
      {
        string format = "-connectionString=\"{0}\"" + (AllowDataloss ? " -allowDataloss" : "");
        return string.Format(format, ConnectionString.Replace("\"", ""));
      }
    }

    public class LogFileViewer
    {
      public static string ExeFilename
      {
        get
        {
          return BxInstallation.GetBatchXpertPath() + "Tools\\Log File Viewer\\Log file viewer.exe";
        }
      }
    }

    public class BatchXpertRecipeEditor
    {
      public static string ExeFilename
      {
        get
        {
          return BxInstallation.GetBatchXpertPath() + "BatchXpert Recipe Editor.exe";
        }
      }

      public static void Run(int Plc, int Unit, int ProgNo)
      {
        Process.Start(ExeFilename, ConstructRunArguments(Plc, Unit, ProgNo));
      }

      public static void Run(int Plc, int Unit, int ProgNo, int StepNo)
      {
        Process.Start(ExeFilename, ConstructRunArguments(Plc, Unit, ProgNo, StepNo));
      }

      public static string ConstructRunArguments(int Plc, int Unit, int ProgNo)
      {
        return string.Format("-Plc=\"{0}\" -Unit=\"{1}\" -ProgNo=\"{2}\"", Plc, Unit, ProgNo);
      }

      public static string ConstructRunArguments(int Plc, int Unit, int ProgNo, int StepNo)
      {
        return ConstructRunArguments(Plc, Unit, ProgNo) + string.Format(" -StepNo=\"{0}\"", StepNo);
      }
    }

    public class FixAcls
    {
      public static string ExeFilename
      {
        get
        {
          return BxInstallation.GetBatchXpertPath() + "Tools\\Commandline Tools\\BxFixACL.exe";
        }
      }

      public static string ConstructArguments(string directory)
      {
        return "-dir=\"" + directory + new string('\\', (directory ?? "").Length - (directory ?? "").TrimEnd('\\').Length) + "\"";
      }
    }
  }
}
