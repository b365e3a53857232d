/*
 * Dialog for editing a list of named time spans, loaded from ChartControl.customTimeSpans each
 * time it is shown. The text boxes edit the selected list item; edits are written back to that
 * item when the selection changes or OK is pressed, and TimeSpans is set only on OK. Programmatic
 * list changes set commiting so the selection events they raise do not write the text boxes into
 * the wrong item.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Linq;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mds
{
    public partial class CustomTimeSpanForm : Form
    {
        /// <summary>
        /// True while the code itself changes the list, so SelectedIndexChanged skips committing.
        /// </summary>
        private volatile bool commiting;
        /// <summary>
        /// Index of the item the text boxes belong to; -1 when they belong to none.
        /// </summary>
        int lastSelectedIndex = -1;

        /// <summary>
        /// Null until OK is pressed; it is a deferred cast over the list box items, read when it is
        /// enumerated.
        /// </summary>
        public IEnumerable<KeyValuePair<string, TimeSpan>> TimeSpans { get; private set; }

        public CustomTimeSpanForm()
        {
            InitializeComponent();
            Shown += new EventHandler(CustomTimeSpanForm_Shown);
            timeSpansListBox.SelectedIndexChanged += new EventHandler(timeSpansListBox_SelectedIndexChanged);
        }


        private void timeSpansListBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // First commit earlier changes
            if (!commiting)
            {
                // Runs before lastSelectedIndex is overwritten, so edits land in the previously
                // selected item.
                TryCommitChange();
            }

            if (timeSpansListBox.SelectedIndex == -1 || timeSpansListBox.SelectedItem == null)
            {
                this.valueTextBox.Text = this.nameTextBox.Text = "";
                lastSelectedIndex = -1;
                return;
            }

            // Get current selection
            var current = (KeyValuePair<string, TimeSpan>)timeSpansListBox.SelectedItem;
            lastSelectedIndex = timeSpansListBox.SelectedIndex;
            this.nameTextBox.Text = current.Key;
            this.valueTextBox.Text = current.Value.ToString();
        }


        private void CustomTimeSpanForm_Shown(object sender, EventArgs e)
        {
            this.valueTextBox.Text = this.nameTextBox.Text = "";
            lastSelectedIndex = -1;
            timeSpansListBox.Items.Clear();
            // AddRange takes object[], hence the cast of the pairs.
            timeSpansListBox.Items.AddRange(ChartControl.customTimeSpans.Cast<object>().ToArray());
        }

        private void addNewButton_Click(object sender, EventArgs e)
        {
            // Names are compared exactly, including case.
            if (!ListContainsName(this.nameTextBox.Text))
            {
                TimeSpan val;
                if (!TimeSpan.TryParse(this.valueTextBox.Text, out val))
                {
                    MessageBox.Show(Resource.MBoxInvalidTimeSpanFormat);
                    return;
                }

                // Selecting the new item raises SelectedIndexChanged. Without the flag, the text
                // boxes, which already hold the new name, would be committed into the old item and
                // be rejected as a duplicate.
                commiting = true;
                timeSpansListBox.Items.Add(new KeyValuePair<string, TimeSpan>(this.nameTextBox.Text, val));
                timeSpansListBox.SelectedIndex = timeSpansListBox.Items.Count - 1;
                commiting = false;
            }
            else
            {
                MessageBox.Show(Resource.MBoxTimeSpanExists);
            }
        }

        private bool ListContainsName(string name)
        {
            foreach (KeyValuePair<string, TimeSpan> kvp in timeSpansListBox.Items)
            {
                if (kvp.Key == name)
                {
                    return true;
                }
            }

            return false;
        }

        private void deleteButton_Click(object sender, EventArgs e)
        {
            if (timeSpansListBox.SelectedIndex >= 0)
            {
                commiting = true;
                // Removing the item changes the selection; the flag stops the deleted item's text
                // from being written into whichever item is selected next.
                this.timeSpansListBox.Items.RemoveAt(this.timeSpansListBox.SelectedIndex);
                commiting = false;
            }
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            // If the pending edit is invalid, a message is shown but the dialog still closes with
            // OK and without that edit.
            TryCommitChange();

            TimeSpans = this.timeSpansListBox.Items.Cast<KeyValuePair<string, TimeSpan>>();
            this.DialogResult = DialogResult.OK;
        }


        /// <summary>
        /// Writes the text boxes back to the item at lastSelectedIndex. It does nothing if that
        /// index is out of range or the item is unchanged, refuses a rename to a name already in
        /// the list, and reports a value that does not parse as a TimeSpan.
        /// </summary>
        private void TryCommitChange()
        {
            if (lastSelectedIndex >= 0 && lastSelectedIndex < timeSpansListBox.Items.Count)
            {
                TimeSpan val;
                if (TimeSpan.TryParse(this.valueTextBox.Text, out val))
                {
                    var oldTs = (KeyValuePair<string, TimeSpan>)timeSpansListBox.Items[lastSelectedIndex];
                    var newTs = new KeyValuePair<string, TimeSpan>(this.nameTextBox.Text, val);

                    if (oldTs.Key == newTs.Key && oldTs.Value == newTs.Value)
                    {
                        return;
                    }

                    // ListContainsName also finds the item itself, so the refusal applies only
                    // when the key changes.
                    if (ListContainsName(this.nameTextBox.Text) && oldTs.Key != newTs.Key)
                    {
                        MessageBox.Show(Resource.MBoxTimeSpanExists);
                        return;
                    }

                    commiting = true;
                    try
                    {
                        timeSpansListBox.Items[lastSelectedIndex] = new KeyValuePair<string, TimeSpan>(
                            this.nameTextBox.Text,
                            val);
                    }
                    finally
                    {
                        // finally clears the flag even if replacing the item throws, so later
                        // selection changes still commit.
                        commiting = false;
                    }
                }
                else
                {
                    MessageBox.Show(Resource.MBoxInvalidTimeSpanFormat);
                }
            }
        }
    }
}
