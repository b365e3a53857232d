using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>The version and version history of the batch data database.</summary>
    public class BDEVersionDialog : DatabaseVersionDialog
    {
        public BDEVersionDialog() : base("BDE Version", "BDE_VERSION")
        {
        }

        public DialogResult ShowDialog(BDE database)
        {
            return base.ShowDialog(database);
        }
    }
}
