/*
 * Deletes old rows from the historic database. The connection string comes from -connectionstring,
 * then -c, then the configured default. The batch and manop switches pick the tables, age gives
 * days and force turns off a guard. For each chosen table it reads the newest TIME_ID and, if that
 * is within 90 days or force is set, deletes rows older than the cutoff. Argument errors also
 * print the help text, and any error sets the exit code to -1. Messages go to both the log and the
 * console through the Write helpers.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using SeldaRio.Logging;
using System;
using System.Data.SqlClient;
using System.Diagnostics;

namespace QuataRa
{
	internal static class Main_Module
	{

		/// <summary>
		/// This static logger is shared by every Write helper.
		/// </summary>
		static SeldaRio.Logging.Logger Log = new SeldaRio.Logging.Logger("BxFilePurge");
		[STAThread()]
		public static void Main()
		{
			try
			{
				SeldaRio.Settings.CommandLineParser.WriteApplicationHeaderToConsole();
				// Setup default logging
				LogManager.SetUpDefaultListeners();
				// log command line parameters
				Log.Debug("Command line Parameters where: " + Environment.CommandLine);
				// create command line object, containing named parameters from the command line parameter collection
				var oCmdLine = new SeldaRio.Settings.CommandLineParser(Environment.CommandLine);

				// defining variables
				string sDatabaseConnectionString = "";
				bool bDeleteBatches = false;
				int iAgeDays = 0;
				bool bDeleteManop = false;
				bool bForceDeletion = false;

				// When both names are given, connectionstring takes precedence over c.
				if (oCmdLine.IsParamDefined("connectionstring"))
				{
					sDatabaseConnectionString = oCmdLine.TryGetParamValue("connectionstring", "");
				}
				else if (oCmdLine.IsParamDefined("c"))
				{
					sDatabaseConnectionString = oCmdLine.TryGetParamValue("c", "");
				}
				else
				{
					WriteInfo("No connection string passed, using default Bde database connection string");
					sDatabaseConnectionString = SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.BdeConnection;
				}

				// bool.Parse accepts only true or false, ignoring case; any other value throws
				// FormatException, which the general handler reports without help text.
				bDeleteBatches = bool.Parse(oCmdLine.TryGetParamValue("batch", "false"));
				bDeleteManop = bool.Parse(oCmdLine.TryGetParamValue("manop", "false"));
				// At least one table must be chosen. The ArgumentException sends control to the
				// handler that prints the help.
				if (!(bDeleteBatches || bDeleteManop))
				{
					throw new ArgumentException("Missing command line parameter 'batch' or 'manop'");
				}

				string it = oCmdLine.TryGetParamValue("age", "0");
				// The default "0" is treated as a missing age. A non-numeric value throws
				// FormatException, for example -age=abc.
				iAgeDays = int.Parse(it);
				if (iAgeDays == 0)
				{
					throw new ArgumentException("Missing command line parameter 'age'");
				}

				bForceDeletion = bool.Parse(oCmdLine.TryGetParamValue("force", "false"));

				// One open connection is shared by every command in both deletion sections.
				var Connection = new SqlConnection(sDatabaseConnectionString);
				Connection.Open();


				// ---------------------------------------------------------------------
				// Deletion of data
				// ---------------------------------------------------------------------
				string queryString;
				object obj;

				if (bDeleteBatches)
				{
					queryString = "Select Max(TIME_ID) from BDE_CHARGE";
					// Max over an empty table returns DBNull, which is tested before the
					// conversion to a date.
					obj = new SqlCommand(queryString, Connection).ExecuteScalar();

					if (obj is DBNull)
					{
						WriteInfo("there are no recorded batches to delete in the database");
					}
					else
					{
						var latestbatch = Conversions.ToDate(obj);
						bool bLooksLikeBackup = false;
						if (!bForceDeletion)
						{
							// check, if this looks like backup data
							var ts = DateAndTime.Now.Subtract(latestbatch);
							// With force unset, a newest batch 120 days old gives TotalDays 120 >
							// 90, so both deletes are skipped. This check uses the local clock,
							// while the cutoff below uses the server's GETDATE().
							if (ts.TotalDays > 90)
							{
								WriteWarning("The youngest recorded batch, is already more than 90 days old. this indicates not current data. In order to not delete back up data, ignoring delete command. You can use the command line 'force' to force execution of the deletion");
								bLooksLikeBackup = true;
							}
						}
						if (!bLooksLikeBackup)
						{
							WriteInfo(string.Format("Deleting batches older than {0} days", iAgeDays));
							// The age is bound as a parameter and negated in SQL. With age 365,
							// rows whose TIME_ID is before the server time minus 365 days are
							// deleted.
							queryString = "Delete from BDE_CHARGE where TIME_ID < DATEADD(day, -@age, GETDATE())";
							var cmd = new SqlCommand(queryString, Connection);
							cmd.Parameters.AddWithValue("@age", iAgeDays);
							int cnt = cmd.ExecuteNonQuery();
							WriteInfo(string.Format("{0} batches where deleted", cnt));
							WriteInfo(string.Format("Deleting corresponding Batch Transfers older than {0} days", iAgeDays));
							// Batch transfers use TIME_ID_START with the same cutoff, and run only
							// when the batch delete above ran.
							queryString = "Delete from BDE_BATCH_TRANSFER where TIME_ID_START < DATEADD(day, -@age, GETDATE())";
							cmd = new SqlCommand(queryString, Connection);
							cmd.Parameters.AddWithValue("@age", iAgeDays);
							cnt = cmd.ExecuteNonQuery();
							WriteInfo(string.Format("{0} batch transfers where deleted", cnt));
						}
					}
				}

				// Manual operations have their own newest-row check, so skipping batches does not
				// skip this section.
				if (bDeleteManop)
				{
					queryString = "Select Max(TIME_ID) from BDE_MANUAL_OP";
					obj = new SqlCommand(queryString, Connection).ExecuteScalar();

					if (obj is DBNull)
					{
						WriteInfo("there are no recorded manual operations to delete in the database");
					}
					else
					{
						var latestmanop = Conversions.ToDate(obj);
						bool bLooksLikeBackup = false;
						if (!bForceDeletion)
						{
							// check, if this looks like backup data
							var ts = DateAndTime.Now.Subtract(latestmanop);
							if (ts.TotalDays > 90)
							{
								WriteWarning("The youngest recorded manual operation, is already more than 90 days old. this indicates not current data. In order to not delete back up data, ignoring delete command. You can use the command line 'force' to force execution of the deletion");
								bLooksLikeBackup = true;
							}
						}
						if (!bLooksLikeBackup)
						{
							WriteInfo(string.Format("Deleting manual operations older than {0} days", iAgeDays));
							queryString = "Delete from BDE_MANUAL_OP where TIME_ID < DATEADD(day, -@age, GETDATE())";
							var cmd = new SqlCommand(queryString, Connection);
							cmd.Parameters.AddWithValue("@age", iAgeDays);
							int cnt = cmd.ExecuteNonQuery();
							WriteInfo(string.Format("{0} manual operations where deleted", cnt));
						}

					}
				}

				// Reached only after both sections have run.
				Connection.Close();
				// ---------------------------------------------------------------------


			}
			catch (System.ArgumentException ex)
			{
				// Argument problems also show usage, so the operator sees the expected switches.
				WriteError(ex);
				ShowHelp();
				Environment.ExitCode = -1;
			}
			catch (Exception ex)
			{
				WriteError(ex);
				Environment.ExitCode = -1;

			}
			finally
			{

				// Restores the default console colours on every exit path.
				Console.ResetColor();

				// in debug mode, wait for any key before exiting, to give operator an opportunity to read any exceptions occurring
				if (Debugger.IsAttached)
				{
					Console.ResetColor();
					Console.WriteLine("Press any key To Exit");
					Console.ReadKey();
				}

			}


		}
		/// <summary> Writes a line of text to both the console and the log file
		/// </summary>
		/// <param name="text"></param>
		private static void WriteInfo(string text)
		{
			// Info messages go to the log and are printed without colour.
			Log.Info(text);
			Console.WriteLine(text);
		}
		/// <summary> Writes a line of text to both the console and the log file
		/// </summary>
		/// <param name="text"></param>
		private static void WriteWarning(string text)
		{
			Log.Warning(text);
			// The colour is reset right after the line, so later output uses the default colours.
			Console.ForegroundColor = ConsoleColor.DarkYellow;
			Console.WriteLine(text);
			Console.ResetColor();
		}
		/// <summary> Writes a line of text to both the console and the log file
		/// </summary>
		/// <param name="text"></param>
		private static void WriteDebug(string text)
		{
			Log.Debug(text);
			Console.WriteLine(text);
		}
		/// <summary> Writes an exception to both the console and the log file
		/// </summary>
		/// <param name="ex"></param>
		private static void WriteError(Exception ex)
		{
			// The full exception goes to the log, and the console formatting is left to the shared
			// parser helper.
			Log.Error(ex);
			SeldaRio.Settings.CommandLineParser.WriteExceptionToConsole(ex);
		}
		/// <summary> Writes the usage help to the console
		/// </summary>
		private static void ShowHelp()
		{

			// The help text is printed only from the ArgumentException handler.
			Console.WriteLine("Delete obsolete data from the Bde historic database in order to free up disk space");
			Console.WriteLine("by default data will only be delete for current data, in order to avoid deletion in backup data. If the last recorded data is younger older then 90 days, no data will be deleted.");
			Console.WriteLine();
			Console.WriteLine("Sample usage (delete batches and manual operations older than 1 year):");
			Console.WriteLine("QuataRa.exe -c='Integrated Security=SSPI;Initial Catalog=BDE;Data Source=.\\GALDATIA' -batch -manop -age=365");

			Console.WriteLine();
			Console.WriteLine("-c='Connection String to the Server'");
			Console.WriteLine("-connectionstring='Connection String to the Server'");
			Console.WriteLine("This parameter is mandatory and defines the connection string to the server, where the objects will be scripted from. The database will be taken from the initial catalog, if not specified otherwise");
			Console.WriteLine();
			Console.WriteLine("-batch");
			Console.WriteLine("Batch historic data will be deleted");
			Console.WriteLine();
			Console.WriteLine("-manop");
			Console.WriteLine("manual operation historic data will be deleted");
			Console.WriteLine();
			Console.WriteLine("-age={age of data to be deleted in days}");
			Console.WriteLine("Defines the age of the data to be deleted. All data older than this age in days will be deleted");
			Console.WriteLine();
			Console.WriteLine("-force");
			Console.WriteLine("this option lets you force deletion regardless if the data is 'current' or not");

		}

	}
}
