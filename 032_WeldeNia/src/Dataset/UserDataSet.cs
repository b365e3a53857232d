/*
 * Defines an in-memory user table with five columns keyed by ID, and an adapter that fills a given
 * table with the same five columns of BC_USERS from the database named by
 * BatchConfig.DefaultSQLConnectionString.
 */
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia.Dataset
{
    /// <summary>The editor's users: BC_USERS of the BatchConfig database.</summary>
    [DesignerCategory("code")]
    public class UserDataSet : DataSet
    {
        public readonly DataTable BC_USERS = new DataTable("BC_USERS");

        public UserDataSet()
        {
            DataSetName = "UserDataSet";
            DataColumn id = BC_USERS.Columns.Add("ID", typeof(int));
            BC_USERS.Columns.Add("USER_NAME", typeof(string));
            BC_USERS.Columns.Add("PASSWORD", typeof(string));
            BC_USERS.Columns.Add("FLAGS", typeof(int));
            BC_USERS.Columns.Add("DEFAULT_LANG_ID", typeof(int));
            // With ID as the primary key, a Fill into a table that was not cleared refreshes rows
            // with a matching ID instead of adding duplicates.
            BC_USERS.PrimaryKey = new[] { id };
            Tables.Add(BC_USERS);
        }
    }
}

namespace WeldeNia.Dataset.UserDataSetTableAdapters
{
    /// <summary>Reads BC_USERS from the BatchConfig database of the suite's settings.</summary>
    public class BC_USERSTableAdapter
    {
        public bool ClearBeforeFill { get; set; }

        public int Fill(DataTable table)
        {
            // When false, rows already in the table stay alongside what the query returns.
            if (ClearBeforeFill) table.Clear();
            using (var connection = new SqlConnection(BatchConfig.DefaultSQLConnectionString))
            using (var adapter = new SqlDataAdapter("SELECT ID, USER_NAME, PASSWORD, FLAGS, DEFAULT_LANG_ID FROM BC_USERS", connection))
            {
                // Fill opens and closes the connection itself and returns the number of rows it
                // added or refreshed.
                return adapter.Fill(table);
            }
        }
    }
}
