using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>The version and version history of the batch configuration database.</summary>
    public class BatchConfigVersionDialog : DatabaseVersionDialog
    {
        public BatchConfigVersionDialog() : base("BatchConfig Version", "BC_VERSION")
        {
        }

        public DialogResult ShowDialog(BatchConfig database)
        {
            return base.ShowDialog(database);
        }
    }
}
