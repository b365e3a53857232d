/*
 * Shows one Unit as a label with its name, times and duration, above a list with one row per step.
 * Setting SelectedUnit rebuilds both.
 */
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase.BatchReport;

namespace SeldaRio.BatchXpert.Forms.Controls
{
    /// <summary>One unit of a batch: its times and the steps it ran.</summary>
    public class UnitView : UserControl
    {
        private readonly Label labelUnit = new Label { Dock = DockStyle.Top, Height = 40 };
        private readonly ListView listSteps = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
        private Unit _SelectedUnit;

        public UnitView()
        {
            listSteps.Columns.Add("Step", 180);
            listSteps.Columns.Add("Start", 140);
            listSteps.Columns.Add("End", 140);
            listSteps.Columns.Add("Duration", 90);
            Controls.Add(listSteps);
            // The Fill list is added before the Top label so the label keeps its strip and the
            // list fills the rest.
            Controls.Add(labelUnit);
        }

        public Unit SelectedUnit
        {
            get { return _SelectedUnit; }
            set
            {
                _SelectedUnit = value;
                listSteps.Items.Clear();
                if (value == null)
                {
                    labelUnit.Text = "";
                    return;
                }
                // The second line reads start to end with the duration in brackets.
                labelUnit.Text = value.Name + "\r\n" + value.StartTime + " - " + value.EndTime + "   (" + value.Duration + ")";
                foreach (UnitStep step in value.Steps)
                    listSteps.Items.Add(new ListViewItem(new[] { step.ToString(), step.StartTime.ToString(), step.EndTime.ToString(), step.Duration.ToString() }));
            }
        }
    }
}
