/*
 * Shows one UnitEvent as a two-line header label above a list with one row per parameter. Setting
 * SelectedEvent rebuilds both, and Clear sets it to null.
 */
using System.Globalization;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase.BatchReport;

namespace SeldaRio.BatchXpert.Forms.Controls
{
    /// <summary>One event of a unit: its time, step and phase, and its parameters with setpoint and actual value.</summary>
    public class UnitEventView : UserControl
    {
        private readonly Label labelEvent = new Label { Dock = DockStyle.Top, Height = 40 };
        private readonly ListView listParameters = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
        private UnitEvent _SelectedEvent;

        public UnitEventView()
        {
            listParameters.Columns.Add("Parameter", 180);
            listParameters.Columns.Add("Setpoint", 90, HorizontalAlignment.Right);
            listParameters.Columns.Add("Actual value", 90, HorizontalAlignment.Right);
            listParameters.Columns.Add("Unit", 60);
            Controls.Add(listParameters);
            // The Fill list is added before the Top label so the label claims its strip and the
            // list takes the rest. Adding them in the other order lets the list lie under the
            // label.
            Controls.Add(labelEvent);
        }

        public UnitEvent SelectedEvent
        {
            get { return _SelectedEvent; }
            set
            {
                _SelectedEvent = value;
                listParameters.Items.Clear();
                if (value == null)
                {
                    labelEvent.Text = "";
                    return;
                }
                // The first line is the time and the parent unit's name, which stays empty when
                // there is no parent. The second line is step number, phase and info.
                labelEvent.Text = value.Time + "   " + value.Parent?.Name + "\r\n" + value.StepNo + ": " + value.PhaseName + "   " + value.Info;
                foreach (UnitParameter parameter in value.Parameters)
                    listParameters.Items.Add(new ListViewItem(new[]
                    {
                        parameter.Name, parameter.ToStringSp(), parameter.ToStringVal(), parameter.UoM
                    }));
            }
        }

        public void Clear()
        {
            SelectedEvent = null;
        }
    }
}
