/*
 * Asks for a time range with two date-time pickers, preset to the 24 hours ending now. fromDate
 * and toDate read and write the pickers directly, so a caller can set them before ShowDialog and
 * read them afterwards. OnFormClosing refuses an OK close while from is not earlier than to, and
 * the dialog stays open. Cancel closes without this check.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SeldaRio.Forms
{
    /// <summary>Asks for a time range (from, to); OK only when from lies before to.</summary>
    public class TimeSpanSelectionDialog : Form
    {
        private readonly DateTimePicker pickerFrom = new DateTimePicker { Format = DateTimePickerFormat.Custom, CustomFormat = "dd.MM.yyyy HH:mm", Width = 160 };
        private readonly DateTimePicker pickerTo = new DateTimePicker { Format = DateTimePickerFormat.Custom, CustomFormat = "dd.MM.yyyy HH:mm", Width = 160 };
        private readonly Button buttonOK = new Button { Text = "OK", DialogResult = DialogResult.OK };
        private readonly Button buttonCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };

        public TimeSpanSelectionDialog()
        {
            Text = "Time span";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = false;
            MaximizeBox = false;
            ClientSize = new Size(270, 120);
            Controls.Add(new Label { Text = "From", Location = new Point(12, 15), AutoSize = true });
            Controls.Add(new Label { Text = "To", Location = new Point(12, 45), AutoSize = true });
            pickerFrom.Location = new Point(90, 12);
            pickerTo.Location = new Point(90, 42);
            buttonOK.Location = new Point(90, 82);
            buttonCancel.Location = new Point(175, 82);
            Controls.AddRange(new Control[] { pickerFrom, pickerTo, buttonOK, buttonCancel });
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;
            // toDate is set first so that fromDate can be derived from it. For example, now 10:00
            // gives from 10:00 the day before.
            toDate = DateTime.Now;
            fromDate = toDate.AddDays(-1);
        }

        public DateTime fromDate
        {
            get { return pickerFrom.Value; }
            set { pickerFrom.Value = value; }
        }

        public DateTime toDate
        {
            get { return pickerTo.Value; }
            set { pickerTo.Value = value; }
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // Equal times are refused as well: from 08:00 with to 08:00 shows the message. Setting
            // e.Cancel keeps the form open so the user can correct the range.
            if (DialogResult == DialogResult.OK && fromDate >= toDate)
            {
                MessageBox.Show(this, "The start must lie before the end.", Text);
                e.Cancel = true;
            }
            base.OnFormClosing(e);
        }
    }
}
