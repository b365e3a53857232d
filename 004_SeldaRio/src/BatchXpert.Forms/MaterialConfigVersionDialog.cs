/*
 * Shows the version and version history of a MaterialConfig database, read from the M_VERSION
 * table through DatabaseVersionDialog.
 */
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>The version and version history of the material database.</summary>
    public class MaterialConfigVersionDialog : DatabaseVersionDialog
    {
        public MaterialConfigVersionDialog() : base("Material Version", "M_VERSION")
        {
        }

        public DialogResult ShowDialog(MaterialConfig database)
        {
            return base.ShowDialog(database);
        }
    }
}
