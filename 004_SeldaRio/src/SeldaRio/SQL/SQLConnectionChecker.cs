/*
 * Answers, through a COUNT query on Sys.sysprocesses, whether sessions are attached to a named
 * database. Each method opens its own connection, runs one parameterised query and closes the
 * connection in finally if it was opened. They differ only in which sessions are left out of the
 * count: the query's own session, every session but those from one application name, or sessions
 * from this process on this machine.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;

namespace SeldaRio.SQL
{
    public class SQLConnectionChecker
    {
        /// <summary>
        /// Check whether any user uses specific database
        /// </summary>
        /// <param name="ConnectionString">Connection string</param>
        /// <param name="DatabaseName">Database name, name will be used to locate database. There is no automatic conversion between database name and database id.</param>
        /// <returns>True whether database is used by any user</returns>
        public static bool isDatabaseInUse(string ConnectionString, string DatabaseName)
        {
            SqlConnection connection = new SqlConnection(ConnectionString);
            try
            {
                connection.Open();

                // dbid > 0 drops sessions with no database; db_name(dbid) matches by name, so
                // DatabaseName must be the name as the server reports it.
                SqlCommand cmd = new SqlCommand("Select Count(dbid) from Sys.sysprocesses WHERE(dbid > 0) AND db_name(dbid) = @DBName AND spid <> @@SPID", connection);
                cmd.Parameters.Add("@DBName", SqlDbType.NVarChar).Value = DatabaseName;
                // Any one session is enough. The session running this query is excluded by spid,
                // whichever database the connection string targets.
                return Convert.ToInt32(cmd.ExecuteScalar()) > 0;
            }
            finally
            {
                if (connection.State == ConnectionState.Open) connection.Close();
            }
        }


        /// <summary>
        /// True when at least one session on the database reports ApplicationName as its program
        /// name.
        /// </summary>
        public static bool isDatabaseInUseBy(string ConnectionString, string DatabaseName, string ApplicationName)
        {
            SqlConnection connection = new SqlConnection(ConnectionString);
            try
            {
                SqlConnectionStringBuilder ConnectionStringBuilder = new SqlConnectionStringBuilder(ConnectionString);
                Guid AppGuid = System.Guid.NewGuid();
                // Giving this connection a fresh GUID as its application name keeps its own
                // session from matching ApplicationName, so the check does not count itself.
                ConnectionStringBuilder.ApplicationName = AppGuid.ToString();
                connection.ConnectionString = ConnectionStringBuilder.ConnectionString;

                connection.Open();

                SqlCommand cmd = new SqlCommand("Select Count(dbid) from Sys.sysprocesses WHERE(dbid > 0) AND db_name(dbid) = @DBName AND program_name = @AppName", connection);
                cmd.Parameters.Add("@DBName", SqlDbType.NVarChar).Value = DatabaseName;
                cmd.Parameters.Add("@AppName", SqlDbType.NVarChar).Value = ApplicationName;
                // With ApplicationName "Billing", a count of 2 matching sessions gives true; 0
                // gives false.
                return Convert.ToInt32(cmd.ExecuteScalar()) > 0;
            }
            finally
            {
                if (connection.State == ConnectionState.Open) connection.Close();
            }
        }

        /// <summary>
        /// Excludes every session whose host process id and host name match this process and
        /// machine, not only the session running the query.
        /// </summary>
        public static bool isDatabaseInUseExceptByMe(string ConnectionString, string DatabaseName)
        {
            SqlConnection connection = new SqlConnection(ConnectionString);
            try
            {
                connection.Open();

                SqlCommand cmd = new SqlCommand("Select Count(dbid) from Sys.sysprocesses WHERE(dbid > 0) AND db_name(dbid) = @DBName AND NOT (hostprocess = @ProcNo AND hostname = @HostName)", connection);
                cmd.Parameters.Add("@DBName", SqlDbType.NVarChar).Value = DatabaseName;
                // The process id is compared with hostprocess as text, so id 4312 must match
                // '4312'.
                cmd.Parameters.Add("@ProcNo", SqlDbType.NVarChar).Value = Process.GetCurrentProcess().Id;
                cmd.Parameters.Add("@HostName", SqlDbType.NVarChar).Value = Environment.MachineName;

                return Convert.ToInt32(cmd.ExecuteScalar()) > 0;
            }
            finally
            {
                if (connection.State == ConnectionState.Open) connection.Close();
            }
        }
    }
}
