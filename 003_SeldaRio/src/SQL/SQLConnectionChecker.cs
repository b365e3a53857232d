/*
 * Checks whether a SQL Server database has open sessions. Each method opens its own connection
 * from the given connection string and counts the rows of sys.sysprocesses for that database under
 * a different filter. It closes the connection in a finally block. The three checks differ only in
 * which sessions they exclude or require: the caller's own session, sessions not from a named
 * application, or sessions from this process on this host. Each returns true when the count is
 * above zero, so a count of 2 gives true and 0 gives false.
 */
using System;

namespace SeldaRio.SQL
{
    public class SQLConnectionChecker
    {

        public static bool isDatabaseInUse(string ConnectionString, string DatabaseName)
        {
            System.Data.SqlClient.SqlConnection conn = new System.Data.SqlClient.SqlConnection(ConnectionString);
            try
            {
                conn.Open();
                System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand("Select Count(dbid) from Sys.sysprocesses WHERE(dbid > 0) AND db_name(dbid) = @DBName AND spid <> @@SPID", conn);
                cmd.Parameters.Add("@DBName", System.Data.SqlDbType.NVarChar).Value = DatabaseName;
                // Any one session counts as in use. This checker's own session is excluded by
                // spid, whichever database the connection string targets.
                return Microsoft.VisualBasic.CompilerServices.Conversions.ToBoolean(Microsoft.VisualBasic.Interaction.IIf(Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectGreater(cmd.ExecuteScalar(), 0, false), true, false));
            }
            finally
            {
                // Open can throw before the state becomes Open, so Close runs only on a connection
                // that actually opened.
                if (conn.State == System.Data.ConnectionState.Open)
                    conn.Close();
            }
        }
        public static bool isDatabaseInUseBy(string ConnectionString, string DatabaseName, string ApplicationName)
        {
            System.Data.SqlClient.SqlConnection conn = new System.Data.SqlClient.SqlConnection(ConnectionString);
            try
            {
                System.Data.SqlClient.SqlConnectionStringBuilder csb = new System.Data.SqlClient.SqlConnectionStringBuilder(ConnectionString);
                // Gives this check's own session a fresh GUID as its application name, so it does
                // not match @AppName and is not counted against the caller.
                csb.ApplicationName = System.Guid.NewGuid().ToString();
                // This must be set before Open so that the new application name reaches the
                // server.
                conn.ConnectionString = csb.ConnectionString;
                conn.Open();
                // Counts only sessions whose program_name equals ApplicationName, the application
                // name a client sets in its connection string.
                System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand("Select Count(dbid) from Sys.sysprocesses WHERE(dbid > 0) AND db_name(dbid) = @DBName AND program_name = @AppName", conn);
                cmd.Parameters.Add("@DBName", System.Data.SqlDbType.NVarChar).Value = DatabaseName;
                cmd.Parameters.Add("@AppName", System.Data.SqlDbType.NVarChar).Value = ApplicationName;
                return Microsoft.VisualBasic.CompilerServices.Conversions.ToBoolean(Microsoft.VisualBasic.Interaction.IIf(Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectGreater(cmd.ExecuteScalar(), 0, false), true, false));
            }
            finally
            {
                if (conn.State == System.Data.ConnectionState.Open)
                    conn.Close();
            }
        }
        public static bool isDatabaseInUseExceptByMe(string ConnectionString, string DatabaseName)
        {
            System.Data.SqlClient.SqlConnection conn = new System.Data.SqlClient.SqlConnection(ConnectionString);
            try
            {

                conn.Open();
                // Excludes sessions that match both this process id and this host name, which
                // covers the session this check itself opened.
                System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand("Select Count(dbid) from Sys.sysprocesses WHERE(dbid > 0) AND db_name(dbid) = @DBName AND NOT (hostprocess = @ProcNo AND hostname = @HostName)", conn);
                cmd.Parameters.Add("@DBName", System.Data.SqlDbType.NVarChar).Value = DatabaseName;
                // The process id is sent as text to compare with the hostprocess column.
                cmd.Parameters.Add("@ProcNo", System.Data.SqlDbType.NVarChar).Value = System.Diagnostics.Process.GetCurrentProcess().Id;
                cmd.Parameters.Add("@HostName", System.Data.SqlDbType.NVarChar).Value = SeldaRio.My.MyProject.Computer.Name;
                return Microsoft.VisualBasic.CompilerServices.Conversions.ToBoolean(Microsoft.VisualBasic.Interaction.IIf(Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectGreater(cmd.ExecuteScalar(), 0, false), true, false));
            }
            finally
            {
                if (conn.State == System.Data.ConnectionState.Open)
                    conn.Close();
            }
        }
    }
}
