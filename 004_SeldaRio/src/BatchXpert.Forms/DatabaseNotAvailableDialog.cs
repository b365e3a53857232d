namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>
    /// Tells that the server answers but the project's database is not there (not attached or not installed), so
    /// the programs of the suite cannot work with it.
    /// </summary>
    public class DatabaseNotAvailableDialog : MessageDialog
    {
        public DatabaseNotAvailableDialog()
            : base("Database not available", "The SQL Server does not hold the database of the project. Check that the project is started and its databases are attached.")
        {
        }
    }
}
