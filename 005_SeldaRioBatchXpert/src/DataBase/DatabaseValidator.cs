using System;
using System.Data.SqlClient;
using System.Windows.Forms;

namespace SeldaRio.BatchXpert.DataBase
{
    /// <summary>
    /// Checks before a program loads a database that the database can be reached and that its schema version is the
    /// one this library needs; tells the user when not.
    /// </summary>
    public static class DatabaseValidator
    {
        public static bool Validate(DatabaseConnectionBase Database)
        {
            string message = GetProblem(Database);
            if (message == null)
                return true;
            MessageBox.Show(message, "Database", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            return false;
        }

        /// <summary>
        /// What keeps the database from being used, null when nothing does.
        /// </summary>
        private static string GetProblem(DatabaseConnectionBase Database)
        {
            try
            {
                Version version = Database.GetVersion();
                if (version < Database.RequiredVersion)
                    return string.Format("The database '{0}' has the version {1}, but version {2} or newer is required. Please update the database.",
                        Database.InitialCatalog, version, Database.RequiredVersion);
                return null;
            }
            catch (SqlException ex)
            {
                return string.Format("The database '{0}' is not available: {1}", Database.InitialCatalog, ex.Message);
            }
        }
    }
}
