using SeldaRio.BatchXpert.DataBase;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>
    /// Warns that the batch configuration database has an older schema version than the programs require.
    /// </summary>
    public class DatabaseVersionCompatibilityWarningDialog : MessageDialog
    {
        public DatabaseVersionCompatibilityWarningDialog(BatchConfig database)
            : base("Database version", string.Format("The database '{0}' has version {1}, but version {2} is required. Update the database before working with the project.",
                database.InitialCatalog, database.GetVersion(), database.RequiredVersion))
        {
        }
    }
}
