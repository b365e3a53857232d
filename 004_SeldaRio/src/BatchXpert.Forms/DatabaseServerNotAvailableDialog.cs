namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>
    /// Tells that the SQL Server named by the data source of the connection does not answer.
    /// </summary>
    public class DatabaseServerNotAvailableDialog : MessageDialog
    {
        public DatabaseServerNotAvailableDialog(string dataSource)
            : base("Database server not available", string.Format("The SQL Server '{0}' does not answer. Check that the server is running and can be reached from this computer.", dataSource))
        {
        }
    }
}
