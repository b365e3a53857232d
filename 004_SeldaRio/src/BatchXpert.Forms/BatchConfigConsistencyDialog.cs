/*
 * Shows the consistency errors of a batch configuration data set as checkable rows, each row
 * keeping its ConsistencyError in Tag. A row starts checked exactly when its error can be
 * repaired. Repair applies the checked repairable errors to the data set, and both Repair and
 * Check then run a check again and rebuild the list from its result. The fastCheck flag set at
 * construction decides whether that check is FastCheck or DeepCheck.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>
    /// Lists the consistency errors of a batch configuration and repairs the checked ones that can be repaired;
    /// "Check" runs the check again (the fast one when the dialog was opened with the fast check's findings).
    /// </summary>
    public class BatchConfigConsistencyDialog : Form
    {
        private readonly BatchConfigDataSet dataSet;
        private readonly bool fastCheck;
        private readonly ListView listErrors = new ListView { Dock = DockStyle.Fill, View = View.Details, CheckBoxes = true, FullRowSelect = true };
        private readonly Button buttonRepair = new Button { Text = "Repair", AutoSize = true };
        private readonly Button buttonCheck = new Button { Text = "Check", AutoSize = true };
        private readonly Button buttonClose = new Button { Text = "Close", AutoSize = true, DialogResult = DialogResult.OK };

        /// <summary>
        /// With only a data set, the dialog runs DeepCheck itself and passes false for fastCheck,
        /// so later Check and Repair clicks run DeepCheck too.
        /// </summary>
        public BatchConfigConsistencyDialog(BatchConfigDataSet dataSet) : this(dataSet, BatchConfigConsistencyChecker.DeepCheck(dataSet))
        {
        }

        public BatchConfigConsistencyDialog(BatchConfigDataSet dataSet, List<ConsistencyError> errors) : this(dataSet, errors, false)
        {
        }

        public BatchConfigConsistencyDialog(BatchConfigDataSet dataSet, List<ConsistencyError> errors, bool fastCheck)
        {
            this.dataSet = dataSet;
            // Kept only to pick which checker the Repair button calls; the Check handler reads the
            // constructor parameter of the same value.
            this.fastCheck = fastCheck;
            Text = "Batch configuration check";
            Size = new Size(800, 450);
            StartPosition = FormStartPosition.CenterParent;
            listErrors.Columns.Add("Severity", 80);
            listErrors.Columns.Add("Category", 120);
            listErrors.Columns.Add("Description", 380);
            listErrors.Columns.Add("Repair", 200);
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            // With right-to-left flow the first control added sits at the right edge, so the order
            // on screen is Check, Repair, Close.
            buttons.Controls.AddRange(new Control[] { buttonClose, buttonRepair, buttonCheck });
            Controls.Add(listErrors);
            // The panel, added after the list, is docked first, so the Fill-docked list takes only
            // the space above the buttons.
            Controls.Add(buttons);
            AcceptButton = buttonClose;
            buttonRepair.Click += ButtonRepair_Click;
            // Shown non-modally (from Tools and after a save) the DialogResult alone does not close it.
            buttonClose.Click += (s, e) => Close();
            buttonCheck.Click += (s, e) => ShowErrors(fastCheck ? BatchConfigConsistencyChecker.FastCheck(dataSet) : BatchConfigConsistencyChecker.DeepCheck(dataSet));
            ShowErrors(errors);
        }

        private void ShowErrors(List<ConsistencyError> errors)
        {
            listErrors.Items.Clear();
            foreach (ConsistencyError error in errors)
            {
                // The Repair column stays empty for errors that cannot be repaired, even if they
                // carry RepairDetails.
                var item = new ListViewItem(new[] { error.Severity.ToString(), error.Category, error.Description, error.CanRepair ? error.RepairDetails : "" });
                item.Tag = error;
                item.Checked = error.CanRepair;
                listErrors.Items.Add(item);
            }
        }

        private void ButtonRepair_Click(object sender, EventArgs e)
        {
            try
            {
                foreach (ListViewItem item in listErrors.CheckedItems)
                {
                    var error = (ConsistencyError)item.Tag;
                    // CanRepair is tested again because the user can check any row, including ones
                    // that started unchecked.
                    if (error.CanRepair) error.Repair(dataSet);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            // The list is rebuilt from a new check instead of removing repaired rows, so it shows
            // whatever errors remain, also after a failed repair.
            ShowErrors(fastCheck ? BatchConfigConsistencyChecker.FastCheck(dataSet) : BatchConfigConsistencyChecker.DeepCheck(dataSet));
        }
    }
}
