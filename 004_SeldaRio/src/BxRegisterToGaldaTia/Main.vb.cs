using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Win32;
using SeldaRio.CommandLine;
using SeldaRio.Logging;
using System;
using System.Diagnostics;
using System.Security;
using static Microsoft.VisualBasic.Conversion;

namespace BxRegisterToGaldaTia
{
    /// <summary>
    /// Static entry class whose only shared state is the logger, so every step opens its registry
    /// keys anew instead of passing them between steps.
    /// </summary>
    internal static class Main
    {
        /// <summary>
        /// Shared by WriteInfo and the error handlers in h, so progress lines and failures end up
        /// in the same log.
        /// </summary>
        private static readonly Logger Log = new Logger("BxRegisterToGaldaTia");
        /// <summary>
        /// Entry point. Help exits with -1 before any registry access. An ArgumentException ends
        /// with -1 plus help text, and any other exception (SecurityException included) ends with
        /// -2. Otherwise the process exits with Environment.ExitCode, which stays 0 unless set.
        /// </summary>
        [STAThread]
        public static void h()
        {
            // The outer try receives whatever the inner catch-all rethrows, so a SecurityException
            // raised while opening a key for writing is handled by the SecurityException branch
            // below.
            try
            {
                CommandLineTools.WriteApplicationHeaderToConsole();
                var parser = new CommandLineParser();
                // Optional switch, also accepted as ?, so a run without arguments goes straight on
                // to registration.
                var helpArg = new BooleanCmdArguement("Help");
                helpArg.Aliases = new[] { "?" };
                helpArg.isOptional = true;
                // Second reference to the same argument object; wasPresent is read through it once
                // parsing is done.
                var helparg = helpArg;

                parser.Arguments.Add(helparg);
                try
                {

                    LogManager.SetUpDefaultListeners();
                    // From here on, any ArgumentException lands in the catch below, which prints
                    // help after the error.
                    parser.DefaultCmdLineHandling();
                    if (helparg.wasPresent)
                    {
                        parser.PrintHelp();
                        Environment.Exit(-1);
                    }



                    // The steps share nothing but the registry and run strictly in this order. An
                    // exception in one skips all later ones, including the menu corrections.
                    RegisterBatchModule();
                    RegisterVisualizationModule();
                    RegisterScriptExtensionModule();
                    RegisterGPControlerModule();
                    RegisterTools();
                    FixMenuForExistingModules();


                    // Reached only when every registration step completed without throwing.
                    Console.ResetColor();
                }
                catch (ArgumentException argument_exc)
                {
                    // Treated as a usage error: exit code -1, logged, printed, followed by help.
                    // It is not rethrown, so the outer handlers never see it.
                    ProjectData.SetProjectError(argument_exc);
                    var thr = argument_exc;
                    Environment.ExitCode = -1;
                    Log.Error(thr);
                    CommandLineTools.WriteExceptionToConsole(thr);
                    Console.WriteLine();
                    parser.PrintHelp();
                    ProjectData.ClearProjectError();
                }
                catch (Exception ex)
                {
                    // Recorded in the Visual Basic error state, then rethrown for the outer
                    // handlers, which set exit code -2.
                    ProjectData.SetProjectError(ex);
                    throw;
                }
            }
            catch (SecurityException ex)
            {
                // Besides the log and console output, the user is told to restart with
                // administrator rights, because opening an HKLM key with write access fails this
                // way without sufficient permissions.
                ProjectData.SetProjectError(ex);
                var thr = ex;
                Environment.ExitCode = -2;
                Log.Error(thr);
                Console.WriteLine("To register the BatchXpert modules, write access to the Windows Registry is required. Please restart with Administrator Privileges");
                CommandLineTools.WriteExceptionToConsole(thr);
                ProjectData.ClearProjectError();
            }
            catch (Exception ex)
            {
                // Any other failure: exit code -2, logged and printed, with no help text.
                ProjectData.SetProjectError(ex);
                var thr = ex;
                Environment.ExitCode = -2;
                Log.Error(thr);

                CommandLineTools.WriteExceptionToConsole(thr);
                ProjectData.ClearProjectError();
            }
            finally
            {
                // With a debugger attached, waits for a key so the console output stays visible.
                if (Debugger.IsAttached)
                {
                    Console.ReadKey();
                }
                // Every path not already ended by Environment.Exit(-1) leaves here with the exit
                // code set above.
                Environment.Exit(Environment.ExitCode);
            }
        }
        /// <summary>
        /// Handles versions 8 and 8.9 independently, so a missing 8 key does not stop the 8.9
        /// attempt. For each version the native path is tried first, then the Wow6432Node path,
        /// which is the 32-bit registry view on 64-bit Windows.
        /// </summary>
        private static void RegisterBatchModule()
        {
            WriteInfo("Registering BatchXpert Batch module to GaldaTia SCADA");
            // OpenSubKey returns null when the key does not exist, and the version then counts as
            // not installed.
            RegistryKey regkey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\VELVIBEX\GaldaTia\8\Module", true);
            if (regkey == null) regkey = Registry.LocalMachine.OpenSubKey(@"Software\Wow6432Node\VELVIBEX\GaldaTia\8\Module", true);
            if (regkey != null)
            {
                RegisterBatchModuleKeysGPClassic(regkey);
                WriteInfo("Successfully Registered the Batch module to GaldaTia 8");
            }
            else
            {
                WriteInfo("GaldaTia 8 not installed. Skipping registration");
            }
            // GP 8.9
            regkey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\VELVIBEX\GaldaTia\8.9\Module", true);
            if (regkey == null)
            {
                // Opens from LocalMachine in two statements; the result equals the one-line
                // fallback used for version 8.
                regkey = Registry.LocalMachine;
                regkey = regkey.OpenSubKey(@"Software\Wow6432Node\VELVIBEX\GaldaTia\8.9\Module", true);
            }
            if (regkey != null)
            {
                RegisterBatchModuleKeysGP89(regkey);
                WriteInfo("Successfully Registered the Batch module to GaldaTia 8.9");
            }
            else
            {
                WriteInfo("GaldaTia 8.9 not installed. Skipping registration");
            }
        }

        /// <summary>
        /// Version 8.9 variant; it writes the same values as RegisterBatchModuleKeysGPClassic
        /// except for Ablauf.
        /// </summary>
        private static void RegisterBatchModuleKeysGP89(RegistryKey RegKey)
        {
            // Opens the subkey for writing or creates it when absent, so the writes below always
            // have a target. SetValue replaces existing values, so a rerun leaves the same state.
            RegistryKey BatchKey = RegKey.OpenSubKey("Batch", true);
            if (BatchKey == null)
            {
                BatchKey = RegKey.CreateSubKey("Batch");
            }

            // Every module this class registers gets the same DWORD Flags value, 4162.
            BatchKey.SetValue("Flags", 4162, RegistryValueKind.DWord);
            BatchKey.SetValue("Ablauf", @"BatchXpert GalmeVo.EXE", RegistryValueKind.String);
            BatchKey.SetValue("Menu", @"BatchXpert", RegistryValueKind.String);
            BatchKey.SetValue("Icons", @"BatchXpert GalmeVo.EXE,1,0,BatchXpert GalmeVo.EXE,1,0", RegistryValueKind.String);
            // Both language values receive identical bytes, converted by HexToByteArray and stored
            // as REG_BINARY.
            BatchKey.SetValue("Berechtigungen_de", HexToByteArray(@"416e6c616765206b6f6e6669677572696572656e0052657a65707465206265617262656974656e005465787465206265617262656974656e0053797374656d65696e7374656c6c756e67656e0000000000000000000000000000000000000000000000000000000000"), RegistryValueKind.Binary);
            BatchKey.SetValue("Berechtigungen_en", HexToByteArray(@"416e6c616765206b6f6e6669677572696572656e0052657a65707465206265617262656974656e005465787465206265617262656974656e0053797374656d65696e7374656c6c756e67656e0000000000000000000000000000000000000000000000000000000000"), RegistryValueKind.Binary);
         }
        /// <summary>
        /// Version 8 variant; it differs from the 8.9 one only in the Ablauf executable.
        /// </summary>
        private static void RegisterBatchModuleKeysGPClassic(RegistryKey RegKey)
        {
            RegistryKey BatchKey = RegKey.OpenSubKey("Batch", true);
            if (BatchKey == null)
            {
                BatchKey = RegKey.CreateSubKey("Batch");
            }

            BatchKey.SetValue("Flags", 4162, RegistryValueKind.DWord);
            BatchKey.SetValue("Ablauf", @"Gp8BatchR.exe", RegistryValueKind.String);
            BatchKey.SetValue("Menu", @"BatchXpert", RegistryValueKind.String);
            BatchKey.SetValue("Icons", @"BatchXpert GalmeVo.EXE,1,0,BatchXpert GalmeVo.EXE,1,0", RegistryValueKind.String);
            BatchKey.SetValue("Berechtigungen_de", HexToByteArray(@"416e6c616765206b6f6e6669677572696572656e0052657a65707465206265617262656974656e005465787465206265617262656974656e0053797374656d65696e7374656c6c756e67656e0000000000000000000000000000000000000000000000000000000000"), RegistryValueKind.Binary);
            BatchKey.SetValue("Berechtigungen_en", HexToByteArray(@"416e6c616765206b6f6e6669677572696572656e0052657a65707465206265617262656974656e005465787465206265617262656974656e0053797374656d65696e7374656c6c756e67656e0000000000000000000000000000000000000000000000000000000000"), RegistryValueKind.Binary);
         }
        
        /// <summary>
        /// Same version-8-then-8.9 pattern as RegisterBatchModule, but both versions receive
        /// identical values from one helper.
        /// </summary>
        private static void RegisterScriptExtensionModule()
        {
            WriteInfo("Registering BatchXpert Script Extension module to GaldaTia SCADA");
            RegistryKey regkey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\VELVIBEX\GaldaTia\8\Module", true);
            if (regkey == null) regkey = Registry.LocalMachine.OpenSubKey(@"Software\Wow6432Node\VELVIBEX\GaldaTia\8\Module", true);

            if (regkey != null)
            {
                RegisterScriptExtensionModuleKeys(regkey);
                WriteInfo("Successfully Registered the Script Extension module to GaldaTia 8");
            }
            else
            {
                WriteInfo("GaldaTia 8 not installed. Skipping registration");
            }
            regkey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\VELVIBEX\GaldaTia\8.9\Module", true);
            if (regkey == null)
            {
                regkey = Registry.LocalMachine;
                regkey = regkey.OpenSubKey(@"Software\Wow6432Node\VELVIBEX\GaldaTia\8.9\Module", true);
            }
            if (regkey != null)
            {
                RegisterScriptExtensionModuleKeys(regkey);
                WriteInfo("Successfully Registered the Script Extension module to GaldaTia 8.9");
            }
            else
            {
                WriteInfo("GaldaTia 8.9 not installed. Skipping registration");
            }
        }

        /// <summary>
        /// Writes the ScriptExt subkey with no access-right texts, unlike the Batch helpers.
        /// </summary>
        private static void RegisterScriptExtensionModuleKeys(RegistryKey RegKey)
        {
            RegistryKey BatchKey = RegKey.OpenSubKey("ScriptExt", true);
            if (BatchKey == null)
            {
                BatchKey = RegKey.CreateSubKey("ScriptExt");
            }

            BatchKey.SetValue("Flags", 4162, RegistryValueKind.DWord);
            BatchKey.SetValue("Ablauf", @"GP Script Extension.exe", RegistryValueKind.String);
            BatchKey.SetValue("Menu", @"BatchXpert", RegistryValueKind.String);
            BatchKey.SetValue("Icons", @"GP Script Extension.exe,1,0,GP Script Extension.exe,1,0", RegistryValueKind.String);
        }
        /// <summary>
        /// Same two-version pattern, applied to the ModControl subkey.
        /// </summary>
        private static void RegisterGPControlerModule()
        {
            WriteInfo("Registering Module Controller to GaldaTia SCADA");
            RegistryKey regkey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\VELVIBEX\GaldaTia\8\Module", true);
            if (regkey == null) regkey = Registry.LocalMachine.OpenSubKey(@"Software\Wow6432Node\VELVIBEX\GaldaTia\8\Module", true);

            if (regkey != null)
            {
                RegisterGPControlerModuleKeys(regkey);
                WriteInfo("Successfully Registered the Module Controller  module to GaldaTia 8");
            }
            else
            {
                WriteInfo("GaldaTia 8 not installed. Skipping registration");

            }
            regkey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\VELVIBEX\GaldaTia\8.9\Module", true);
            if (regkey == null)
            {
                regkey = Registry.LocalMachine;
                regkey = regkey.OpenSubKey(@"Software\Wow6432Node\VELVIBEX\GaldaTia\8.9\Module", true);
            }
            if (regkey != null)
            {
                RegisterGPControlerModuleKeys(regkey);
                WriteInfo("Successfully Registered the Module Controller module to GaldaTia 8.9");
            }
            else
            {
                WriteInfo("GaldaTia 8.9 not installed. Skipping registration");
            }
        }

        private static void RegisterGPControlerModuleKeys(RegistryKey RegKey)
        {
            RegistryKey ModControlKey = RegKey.OpenSubKey("ModControl", true);
            if (ModControlKey == null)
            {
                ModControlKey = RegKey.CreateSubKey("ModControl");
            }

            ModControlKey.SetValue("Flags", 4162, RegistryValueKind.DWord);
            ModControlKey.SetValue("Ablauf", @"GP Module Controler.exe", RegistryValueKind.String);
            // Put under the tools menu, not the menu that the Batch and ScriptExt entries use.
            ModControlKey.SetValue("Menu", @"tools", RegistryValueKind.String);
            ModControlKey.SetValue("Icons", @"GP Module Controler.exe,1,0,GP Module Controler.exe,1,0", RegistryValueKind.String);
        }
        /// <summary>
        /// Writes only access-right texts, into the Visualisierung subkey, for each installed
        /// version.
        /// </summary>
        private static void RegisterVisualizationModule()
        {
            WriteInfo("Registering BatchXpert Texts for User Access Rights to GaldaTia SCADA");
            RegistryKey regkey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\VELVIBEX\GaldaTia\8\Module", true);
            if (regkey == null) regkey = Registry.LocalMachine.OpenSubKey(@"Software\Wow6432Node\VELVIBEX\GaldaTia\8\Module", true);
            if (regkey != null)
            {
                RegisterVisualizationKeys(regkey);
                WriteInfo("Successfully Registered the Texts for User Access Rights to GaldaTia 8");
            }
            else
            {
                WriteInfo("GaldaTia 8 not installed. Skipping registration");
            }
            // GP 8.9
            regkey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\VELVIBEX\GaldaTia\8.9\Module", true);
            if (regkey == null)
            {
                regkey = Registry.LocalMachine;
                regkey = regkey.OpenSubKey(@"Software\Wow6432Node\VELVIBEX\GaldaTia\8.9\Module", true);
            }
            if (regkey != null)
            {
                RegisterVisualizationKeys(regkey);
                WriteInfo("Successfully Registered the Texts for User Access Rights to GaldaTia 8.9");
            }
            else
            {
                WriteInfo("GaldaTia 8.9 not installed. Skipping registration");
            }
        }
        
        private static void RegisterVisualizationKeys(RegistryKey RegKey)
        {
            RegistryKey VisHey = RegKey.OpenSubKey("Visualisierung", true);
            if (VisHey == null)
            {
                VisHey = RegKey.CreateSubKey("Visualisierung");
            }

            // The German and English values come from different hex strings, each converted to raw
            // bytes and stored as REG_BINARY.
            VisHey.SetValue("Berechtigungen_de", HexToByteArray(@"3100320033004b6f6e74726f6c6c6d6f64756c652062656469656e656e0045696e6661636865204d6f64756c20506172616d657465720045727765697465727465204d6f64756c20506172616d65746572003700457870657274656e6d6f6475730039003130005465696c616e6c6167652042656469656e656e0045727765697465727465205465696c616e6c6167656e62656469656e756e670052657a65707465207374617274656e005072494420e46e6465726e005465696c616e6c6167656e20456967656e736368616674656e20e46e6465726e003136003137003138003139003230005656697375206265656e64656e005a756772696666206175662057696e646f77730045727765697465727465205765726b7a6575676500323400323500323600323700323800323900333000333100333200"), RegistryValueKind.Binary);
                    VisHey.SetValue("Berechtigungen_en", HexToByteArray(@"3100320033004f70657261746520436f6e74726f6c204d6f64756c657300426173696320436f6e66696775726174696f6e206f6620636f6e74726f6c204d6f64756c657300416476616e63656420436f6e66696775726174696f6e206f6620436f6e74726f6c204d6f64756c6573003700457870657274204d6f6465003900313000426173696320556e6974206f7065726174696f6e00416476616e63656420556e6974206f7065726174696f6e00537461727420526563697065004d6f646966792050726964004368616e676520556e69742050726f706572746965730031360031370031380031390032300053687574646f776e2056697375004163636573732057696e646f777300416476616e63656420546f6f6c7300323400323500323600323700323800323900333000333100333200"), RegistryValueKind.Binary);
        }

        /// <summary>
        /// Registers the MultiMon tool for each installed version. Success messages come from
        /// RegisterMultiMonitor, not from here.
        /// </summary>
        private static void RegisterTools()
        {
            WriteInfo("Registering GaldaTia Tools");
            RegistryKey regkey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\VELVIBEX\GaldaTia\8\Module", true);
            if (regkey == null) regkey = Registry.LocalMachine.OpenSubKey(@"Software\Wow6432Node\VELVIBEX\GaldaTia\8\Module", true);

            if (regkey != null)
            {
                RegisterMultiMonitor(regkey);
            }
            else
            {
                WriteInfo("GaldaTia 8 not installed. Skipping registration");

            }
            regkey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\VELVIBEX\GaldaTia\8.9\Module", true);
            if (regkey == null)
            {
                regkey = Registry.LocalMachine;
                regkey = regkey.OpenSubKey(@"Software\Wow6432Node\VELVIBEX\GaldaTia\8.9\Module", true);
            }
            if (regkey != null)
            {
                RegisterMultiMonitor(regkey);
            }
            else
            {
                WriteInfo("GaldaTia 8.9 not installed. Skipping registration");
            }
        }
        /// <summary>
        /// Besides Ablauf, also sets Editor to the same executable and places the entry under the
        /// tools menu.
        /// </summary>
        private static void RegisterMultiMonitor(RegistryKey RegKey)
        {
            WriteInfo("Registering GaldaTia Multi Monitor Manager");
            RegistryKey MultiMonKey = RegKey.OpenSubKey("MultiMon", true);
            if (MultiMonKey == null)
            {
                MultiMonKey = RegKey.CreateSubKey("MultiMon");
            }

            MultiMonKey.SetValue("Flags", 4162, RegistryValueKind.DWord);
            MultiMonKey.SetValue("Ablauf", @"GP MultiMonitor.exe", RegistryValueKind.String);
            MultiMonKey.SetValue("Editor", @"GP MultiMonitor.exe", RegistryValueKind.String);
            MultiMonKey.SetValue("Menu", @"tools", RegistryValueKind.String);
            MultiMonKey.SetValue("Icons", @"GP MultiMonitor.exe,1,0,GP MultiMonitor.exe,1,0", RegistryValueKind.String);
            WriteInfo("Successfully Registered the Multi Monitor module to GaldaTia 8.9");
        }
        /// <summary>
        /// Only changes Menu on modules that already exist. Version 8 gets eight modules sorted
        /// into Reports, Other and data Logging; version 8.9 gets only the two report modules, with
        /// the lower-case menu name reports.
        /// </summary>
        private static void FixMenuForExistingModules()
        {
            WriteInfo("Correcting Menu Assignations");
            RegistryKey RegKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\VELVIBEX\GaldaTia\8\Module", true);
            if (RegKey == null) RegKey = Registry.LocalMachine.OpenSubKey(@"Software\Wow6432Node\VELVIBEX\GaldaTia\8\Module", true);

            if (RegKey != null)
            {
                FixMenuForModule(RegKey, "Druckreport", "Reports");
                FixMenuForModule(RegKey, "WebReport", "Reports");
                FixMenuForModule(RegKey, "WinLock", "Other");
                FixMenuForModule(RegKey, "Scheduler", "Other");
                FixMenuForModule(RegKey, "S/P-Kalender", "Other");
                FixMenuForModule(RegKey, "WebExplorer", "Other");
                FixMenuForModule(RegKey, "VarSniffer", "Other");
                FixMenuForModule(RegKey, "Measurements", "data Logging");


            }
            else
            {
                WriteInfo("GaldaTia 8 not installed. Skipping registration");

            }
            RegKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\VELVIBEX\GaldaTia\8.9\Module", true);
            if (RegKey == null)
            {
                RegKey = Registry.LocalMachine;
                RegKey = RegKey.OpenSubKey(@"Software\Wow6432Node\VELVIBEX\GaldaTia\8.9\Module", true);
            }
            if (RegKey != null)
            {
                FixMenuForModule(RegKey, "Druckreport", "reports");
                FixMenuForModule(RegKey, "WebReport", "reports");

            }
            else
            {
                WriteInfo("GaldaTia 8.9 not installed. Skipping registration");
            }
        }
        /// <summary>
        /// If the module subkey is absent nothing is created, so uninstalled modules are skipped
        /// without a message. An existing Menu value is overwritten.
        /// </summary>
        private static void FixMenuForModule(RegistryKey RegKey, string ModuleName, string MenuName)
        {
            RegistryKey ModuleKey = RegKey.OpenSubKey(ModuleName, true);
            if (ModuleKey != null)
            {
                ModuleKey.SetValue("Menu", MenuName, RegistryValueKind.String);
            }
        }
        /// <summary>
        /// Every progress message goes both to the log and to the console.
        /// </summary>
        private static void WriteInfo(string text)
        {
            Log.Info(text);
            Console.WriteLine(text);
        }
        /// <summary>
        /// Parses a hex string two characters per byte, left to right. For "0A1F", n = 4 gives
        /// Round(4/2 - 1) + 1 = 2 bytes; the loop runs with i = 0 and 2, storing 0x0A at index 0
        /// and 0x1F at index 1. An empty string yields an empty array. Both upper- and lower-case
        /// digits parse, and a non-hex pair makes Convert.ToByte throw FormatException.
        /// </summary>
        public static byte[] HexToByteArray(string HexString)
        {
            int NumberChars = HexString.Length;
            // The input must have even length. For n = 3, 0.5 rounds to 0 (Math.Round rounds
            // halves to even), giving one byte; the pass with i = 2 then calls Substring(2, 2) and
            // throws ArgumentOutOfRangeException.
            var bytes = new byte[(int)Math.Round((double)NumberChars / 2d - 1d) + 1];
            int loopTo = NumberChars - 1;
            // i only takes even values, so i / 2 is exact and each pair fills the next array slot.
            for (int i = 0, loopTo1 = loopTo; i <= loopTo1; i += 2)
                bytes[(int)Math.Round((double)i / 2d)] = Convert.ToByte(HexString.Substring(i, 2), 16);
            return bytes;
        }
    }
}
