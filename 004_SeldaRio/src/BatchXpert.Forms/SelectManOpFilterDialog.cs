/*
 * Edits a manual-operation filter without touching the caller's object. ShowDialog(filter) clones
 * the filter and loads each field into a row made of a checkbox and a value control, plus the two
 * date pickers. It then runs the form modally. Only after OK are the control values written back
 * into the clone, which ManOpFilter exposes; after Cancel, ManOpFilter holds the unchanged clone.
 * ManOpFilter is set only through this overload, so callers must use it rather than the base
 * ShowDialog.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase.ManualOperations;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>Edits a copy of a manual operation filter: batch, object code, PRID, one column value and the time range.</summary>
    public class SelectManOpFilterDialog : Form
    {
        private readonly CheckBox checkBatch = new CheckBox { Text = "Batch", AutoSize = true };
        /// <summary>
        /// The range runs from the default minimum of 0 to int.MaxValue, so the (int) casts on OK
        /// stay within int.
        /// </summary>
        private readonly NumericUpDown numericBatch = new NumericUpDown { Maximum = int.MaxValue, Width = 120 };
        private readonly CheckBox checkObjectCode = new CheckBox { Text = "Object code", AutoSize = true };
        private readonly TextBox textObjectCode = new TextBox { Width = 120 };
        private readonly CheckBox checkPrid = new CheckBox { Text = "PRID", AutoSize = true };
        private readonly NumericUpDown numericPrid = new NumericUpDown { Maximum = int.MaxValue, Width = 120 };
        private readonly CheckBox checkAdvanced = new CheckBox { Text = "Column", AutoSize = true };
        /// <summary>
        /// DropDownList allows only the names loaded from SearchableAdvancedColumnNames; free text
        /// cannot be typed.
        /// </summary>
        private readonly ComboBox comboColumn = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 120 };
        private readonly TextBox textAdvancedValue = new TextBox { Width = 120 };
        private readonly DateTimePicker pickerFrom = new DateTimePicker { Format = DateTimePickerFormat.Custom, CustomFormat = "dd.MM.yyyy HH:mm", Width = 150 };
        private readonly DateTimePicker pickerTo = new DateTimePicker { Format = DateTimePickerFormat.Custom, CustomFormat = "dd.MM.yyyy HH:mm", Width = 150 };

        public SelectManOpFilterDialog()
        {
            Text = "Filter";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = false;
            MaximizeBox = false;
            ClientSize = new Size(400, 260);
            comboColumn.Items.AddRange(ManOpFilterOption.SearchableAdvancedColumnNames);
            Place(checkBatch, numericBatch, 12);
            Place(checkObjectCode, textObjectCode, 42);
            Place(checkPrid, numericPrid, 72);
            Place(checkAdvanced, comboColumn, 102);
            textAdvancedValue.Location = new Point(260, 102);
            Controls.Add(textAdvancedValue);
            Controls.Add(new Label { Text = "From", Location = new Point(12, 145), AutoSize = true });
            Controls.Add(new Label { Text = "To", Location = new Point(12, 175), AutoSize = true });
            pickerFrom.Location = new Point(130, 142);
            pickerTo.Location = new Point(130, 172);
            Controls.Add(pickerFrom);
            Controls.Add(pickerTo);
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(232, 222) };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(313, 222) };
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>
        /// Puts a checkbox at x 12 and its value control at x 130 on one row. The checkbox sits 2
        /// px lower so its text lines up with the value box; for example, top 42 puts the checkbox
        /// at y 44.
        /// </summary>
        private void Place(CheckBox check, Control value, int top)
        {
            check.Location = new Point(12, top + 2);
            value.Location = new Point(130, top);
            Controls.Add(check);
            Controls.Add(value);
        }

        /// <summary>the filter as edited (after OK)</summary>
        public ManOpFilterOption ManOpFilter { get; private set; }

        public DialogResult ShowDialog(ManOpFilterOption filter)
        {
            // Cloning keeps the caller's filter unchanged until they take ManOpFilter. A null
            // filter starts from a new default ManOpFilterOption.
            ManOpFilter = (filter ?? new ManOpFilterOption()).Clone();
            checkBatch.Checked = ManOpFilter.BatchActive;
            // NumericUpDown.Value throws ArgumentOutOfRangeException for values outside
            // 0..int.MaxValue, so a negative Batch or Prid in the filter fails here.
            numericBatch.Value = ManOpFilter.Batch;
            checkObjectCode.Checked = ManOpFilter.ObjectCodeActive;
            textObjectCode.Text = ManOpFilter.ObjectCode;
            checkPrid.Checked = ManOpFilter.PridActive;
            numericPrid.Value = ManOpFilter.Prid;
            checkAdvanced.Checked = ManOpFilter.AdvancedActive;
            comboColumn.SelectedItem = ManOpFilter.AdvancedColoumnName;
            textAdvancedValue.Text = ManOpFilter.AdvancedValue;
            pickerFrom.Value = ManOpFilter.fromDate;
            pickerTo.Value = ManOpFilter.toDate;

            // The base ShowDialog blocks until the form closes; only then are the controls read
            // back.
            DialogResult result = ShowDialog();
            if (result == DialogResult.OK)
            {
                ManOpFilter.BatchActive = checkBatch.Checked;
                ManOpFilter.Batch = (int)numericBatch.Value;
                ManOpFilter.ObjectCodeActive = checkObjectCode.Checked;
                ManOpFilter.ObjectCode = textObjectCode.Text;
                ManOpFilter.PridActive = checkPrid.Checked;
                ManOpFilter.Prid = (int)numericPrid.Value;
                // The column filter counts as active only when a column is also chosen. A ticked
                // box with no selection yields AdvancedActive false.
                ManOpFilter.AdvancedActive = checkAdvanced.Checked && comboColumn.SelectedItem != null;
                // Convert.ToString turns a null selection into an empty string rather than null.
                ManOpFilter.AdvancedColoumnName = Convert.ToString(comboColumn.SelectedItem);
                ManOpFilter.AdvancedValue = textAdvancedValue.Text;
                ManOpFilter.fromDate = pickerFrom.Value;
                ManOpFilter.toDate = pickerTo.Value;
            }
            // The caller should check for OK; ManOpFilter holds edited values only in that case.
            return result;
        }
    }
}
