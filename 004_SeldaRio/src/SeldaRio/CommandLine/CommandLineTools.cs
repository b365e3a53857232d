/*
 * Static console helpers: an application header built from My.MyProject.Application.Info, red
 * error messages written to standard error, and opening a console through kernel32's AllocConsole.
 * The methods share no state beyond the console's foreground colour, which each error writer sets
 * to red and resets after writing.
 */
using System;
using System.Runtime.InteropServices;
using SeldaRio.CommandLine;

namespace SeldaRio.CommandLine
{
    public class CommandLineTools
    {
        #region Native Methods
        /// <summary>
        /// Holds the P/Invoke declaration; AllocConsole returns false when it fails, for example
        /// when the process already has a console.
        /// </summary>
        private class NativeMethods
        {
            [DllImport("kernel32.dll")]
            public static extern bool AllocConsole();
        }
        #endregion
        public CommandLineTools()
        {
            
        }

        public static void WriteApplicationHeaderToConsole()
        {
            Console.WriteLine(My.MyProject.Application.Info.Title);
            Console.WriteLine(My.MyProject.Application.Info.Version.Major + "." + My.MyProject.Application.Info.Version.Minor + "." + My.MyProject.Application.Info.Version.Build);
            Console.WriteLine(My.MyProject.Application.Info.Copyright);
            Console.WriteLine();
        }

        public static void WriteExceptionToConsole(Exception ex)
        {
            // The colour is set on the console while the text goes to Console.Error; ResetColor
            // afterwards keeps later output uncoloured.
            Console.ForegroundColor = ConsoleColor.Red;
            Console.Error.WriteLine("Error during operation:");
            Console.Error.WriteLine(ex.Message);
            Console.ResetColor();
        }

        public static void WriteExceptionToConsole(Exception ex, String Message)
        {
            Console.ForegroundColor = ConsoleColor.Red;
            Console.Error.WriteLine(Message);
            Console.Error.WriteLine(ex.Message);
            Console.ResetColor();
        }

        public static void WriteExceptionToConsole(String Message) {
			Console.ForegroundColor = ConsoleColor.Red;
            Console.Error.WriteLine(Message);
            Console.ResetColor();
        }
		
		public static void ShowNewConsole() {
			// Opens a console for a process that has none, such as a windowed application; the
			// result is not checked. AllocConsole is Windows' own; elsewhere the process writes to
			// the console it was started from.
			if (Environment.OSVersion.Platform == PlatformID.Win32NT) NativeMethods.AllocConsole();
		}
    }


}
