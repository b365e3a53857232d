/*
 * Static startup helpers for BatchXpert applications. Init sets up logging once, then applies a UI
 * culture chosen from configuration and the command line. InitWithoutExceptionDialogs turns
 * exception dialogs off first and then runs Init. Both setup steps catch and log their own
 * exceptions, so startup goes on even when logging or culture setup fails.
 */
using SeldaRio.BatchXpert.Configuration;
using System;
using System.Globalization;
using SeldaRio.CommandLine;

namespace SeldaRio.BatchXpert.Environment
{
  public class BxApplicationBase
  {
    /// <summary>
    /// This flag is set before the try block, so a later Init call skips logging setup even when
    /// the first attempt threw.
    /// </summary>
    private static bool LoggingSetUp = false;

    public static GeneralBatchXpertSettings Config
    {
      get
      {
        return GeneralBatchXpertSettings.Instance;
      }
    }

    public static void Init()
    {
      SetupLogging();
      SetupStartupCulture();
    }

    public static void InitWithoutExceptionDialogs()
    {
      // The flag is set ahead of Init so it is already in place when logging and its default error
      // dialogs are set up.
      Logging.LoggingForms.NoExceptionDialogs = true;
      Init();
    }

    private static void SetupLogging()
    {
      if (LoggingSetUp)
        return;
      LoggingSetUp = true;

      try
      {
        Logging.LogManager.SetUpDefaultListeners(BxInstallation.GetLogfilePath());
        Logging.LogManager.LoggingThreshold = Config.LogLevel;
        Logging.LoggingForms.SetUpDefaultErrorDialogs(false);

        Logging.LogManager.DefLogger.Debug(string.Format("BatchXpert Version: '{0}' installed in: '{1}'", BxInstallation.GetBatchXpertVersion(), BxInstallation.GetBatchXpertPath()));
      }
      catch (Exception ex)
      {
        Logging.LogManager.DefLogger.Error("Error while setting up Logging", ex);
      }
    }

    public static void SetupStartupCulture()
    {
      try
      {
        StringCmdArgument cmdLang = new StringCmdArgument("Lang", Config.StartupLanguage);
        IntegerCmdArguement cmdLangID = new IntegerCmdArguement("LangID", 0, 2);

        CommandLineParser cmdLineParser = new CommandLineParser();
        cmdLineParser.Arguments.Add(cmdLang);
        cmdLineParser.Arguments.Add(cmdLangID);
        cmdLineParser.DefaultCmdLineHandling();

        // LangID takes priority over Lang. The values 0, 1 and 2 pick SystemLanguage0, 1 or 2 from
        // the configuration, and any other value leaves Lang as parsed.
        if (cmdLangID.wasPresent)
        {
          switch (cmdLangID.Value)
          {
            case 0:
              cmdLang.Value = Config.SystemLanguage0;
              break;
            case 1:
              cmdLang.Value = Config.SystemLanguage1;
              break;
            case 2:
              cmdLang.Value = Config.SystemLanguage2;
              break;
          }
        }

        // The value "auto", in any letter case, or an empty value keeps the culture the process
        // already has.
        if (cmdLang.Value.ToLower() == "auto")
          return;
        if (string.IsNullOrEmpty(cmdLang.Value))
          return;

        Localization.UICultureChanger.ChangeCulture(new CultureInfo(cmdLang.Value));
      }
      catch (Exception ex)
      {
        Logging.LogManager.DefLogger.Error("Error while setting initial Application Culture", ex);
      }
    }
  }
}
