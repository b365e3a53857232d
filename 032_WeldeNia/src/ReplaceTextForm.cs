/*
 * Finds rows in the batch configuration tables and rewrites one of their text fields. A search,
 * either by regular expression over TEXT_0, TEXT_1 or TEXT_2 or by the integer NO column, fills
 * the list view with FoundItem entries whose Tag is the matching DataRow. Replace then writes into
 * the rows of the checked entries, inside a bulk update of the main form's tree view, which is
 * refilled afterwards. Init must run before Replace, because it stores the MainForm that
 * ReplaceText uses, and it is also what fills both table lists.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using SeldaRio.Localization;
using System.Text.RegularExpressions;
using System.Data;

namespace WeldeNia
{
    public partial class ReplaceTextForm : Form
    {
        /// <summary>
        /// Set only by Init; ReplaceText uses it to suspend and refresh the main tree view.
        /// </summary>
        private MainForm _MainForm;

        /// <summary>
        /// A list view row for one found DataRow, showing its three texts, comment, table type and
        /// parent path.
        /// </summary>
        private class FoundItem : ListViewItem
        {
            private DataRow _dr;

            /// <summary>
            /// The Tag is the DataRow itself, which is how ReplaceText gets back from a checked
            /// list entry to the row it writes.
            /// </summary>
            public FoundItem(DataRow Row)
            {
                this._dr = Row;
                this.Tag = Row;

                // New results start checked, so Replace acts on every hit unless the user unchecks
                // some.
                this.Checked = true;


                // DBNull.ToString() gives an empty string, so null text fields show blank.
                this.Text = _dr["TEXT_0"].ToString();
                this.SubItems.Add(_dr["TEXT_1"].ToString());
                this.SubItems.Add(_dr["TEXT_2"].ToString());

                // Not every table has a COMMENT column; an empty subitem keeps the later columns
                // aligned under their headers.
                if (_dr.Table.Columns.Contains("COMMENT"))
                { 
                    this.SubItems.Add(_dr["COMMENT"].ToString());
                }
                else
                {
                    this.SubItems.Add("");
                }

                // The subitem order must match the designer's column order: Text0, Text1, Text2,
                // Comment, Type, Hierarchy.
                this.SubItems.Add(this.RowTypeText());

                try
                {
                    // The hierarchy subitem is added first and filled as the parents are walked,
                    // so a failure part way leaves a partial path instead of a missing column.
                    ListViewItem.ListViewSubItem lvhi = this.SubItems.Add("");
                    if (_dr.Table.ParentRelations.Count > 0)
                    {
                        // Only the last parent relation of each table is followed, one level at a
                        // time, until a row has no parent or its table has no parent relations.
                        DataRelation r = _dr.Table.ParentRelations[_dr.Table.ParentRelations.Count - 1];
                        DataRow parent = _dr;
                        while (r != null)
                        {
                            parent = parent.GetParentRow(r);
                            if (parent == null)
                            { 
                                break; 
                            }
                            // The text starts empty, so a row under a phase under a class ends up
                            // as " : PhaseName : ClassName", nearest parent first, with a leading
                            // separator.
                            lvhi.Text = lvhi.Text + " : " + parent[LanguageHelper.LanguageFieldName]?.ToString();
                            if (parent.Table.ParentRelations.Count == 0)
                            { 
                                break; 
                            }
                            r = parent.Table.ParentRelations[parent.Table.ParentRelations.Count - 1];
                        }
                    }
                }
                catch
                {
                }
            }

            /// <summary>
            /// Matches by table type rather than instance, so a row still gets its localized label
            /// if the dataset's table objects have been replaced; unknown tables fall back to
            /// TableName.
            /// </summary>
            private string RowTypeText()
            {
                foreach (TableItem ti in _map)
                {
                    if (ti.Table.GetType() == _dr.Table.GetType())
                    {
                        return ti.Text;
                    }
                }

                return _dr.Table.TableName;
            }

            /// <summary>
            /// Same labels and tables as the ones Init puts into the checked lists.
            /// </summary>
            private static List<TableItem> BuildTableMapping()
            {
                return new List<TableItem>() {
						            new TableItem(LanguageHelper.GetLocalizedText("Areas"), ConfigDataSetHelper.batchConfigDataSet.BC_AREAS),
						            new TableItem(LanguageHelper.GetLocalizedText("Classes"), ConfigDataSetHelper.batchConfigDataSet.BC_CLASSES),
						            new TableItem(LanguageHelper.GetLocalizedText("Properties"), ConfigDataSetHelper.batchConfigDataSet.BC_PROPERTIES),
						            new TableItem(LanguageHelper.GetLocalizedText("Phases"), ConfigDataSetHelper.batchConfigDataSet.BC_PHASES),
						            new TableItem(LanguageHelper.GetLocalizedText("Parameters"), ConfigDataSetHelper.batchConfigDataSet.BC_PARAMS),
						            new TableItem(LanguageHelper.GetLocalizedText("Parameter Types"), ConfigDataSetHelper.batchConfigDataSet.BC_PARAM_TYPES),
						            new TableItem(LanguageHelper.GetLocalizedText("Enumerations"), ConfigDataSetHelper.batchConfigDataSet.BC_ENUMS),
						            new TableItem(LanguageHelper.GetLocalizedText("Enumeration Values"), ConfigDataSetHelper.batchConfigDataSet.BC_ENUM_VALS),
						            new TableItem(LanguageHelper.GetLocalizedText("PLCs"), ConfigDataSetHelper.batchConfigDataSet.BC_PLCS),
						            new TableItem(LanguageHelper.GetLocalizedText("Units"), ConfigDataSetHelper.batchConfigDataSet.BC_UNITS),
						            new TableItem(LanguageHelper.GetLocalizedText("Recipe Texts"), ConfigDataSetHelper.batchConfigDataSet.BC_RECIPE_TEXT)
						        };
            }
            
            /// <summary>
            /// A static initializer runs once, so these labels keep the culture active when
            /// FoundItem was first used and do not follow later culture changes.
            /// </summary>
            static List<TableItem> _map = BuildTableMapping();
        }

        /// <summary>
        /// Focus starts in the find box, so typing and pressing Return searches at once.
        /// </summary>
        public ReplaceTextForm()
        {
            this.InitializeComponent();
            // Culture changes re-run Init, which rebuilds both table lists with new labels.
            UICultureChanger.UICultureChanged += OnCultureChanged;
            this.ActiveControl = tbFindText;
        }

        /// <summary>
        /// Writes into the DataRows of the checked list entries, in the text field picked by the
        /// find radio buttons, even when the list came from a search by number.
        /// </summary>
        private void ReplaceText()
        {
            try
            {
                // Must pair with EndBulkDataUpdate in the finally block, which runs even when a
                // row write throws.
                this._MainForm.tvMain.BeginBulkDataUpdate();
                // The later checks override this default; if none of the three buttons is checked,
                // TEXT_0 is used.
                string FieldName = "TEXT_0";
                
                if (this.rbFindText0.Checked)
                {
                    FieldName = "TEXT_0";
                }

                if (this.rbFindText1.Checked)
                {
                    FieldName = "TEXT_1";
                }

                if (this.rbFindText2.Checked)
                {
                    FieldName = "TEXT_2";
                }

                // Whole-text mode overwrites the field whatever it held, without using the find
                // pattern.
                if (this.radioButtonWholeText.Checked)
                {
                    foreach (System.Windows.Forms.ListViewItem lvi in this.listViewFoundItems.CheckedItems)
                    {
                        DataRow dr = lvi.Tag as DataRow;
                        if (dr != null)
                        {
                            dr[FieldName] = this.tbReplaceText.Text;
                        }
                    }
                }

                // The replacement text goes through Regex.Replace, so "$1" or "$$" in it are
                // substitution tokens, not literal text, and every match in the field is replaced,
                // not only the first. An empty find text (a search by number) replaces nothing.
                if (this.radioButtonReplaceMatch.Checked && !string.IsNullOrEmpty(this.tbFindText.Text))
                {
                    Regex re;
                    if (this.checkBoxIgnoreCase.Checked)
                    {
                        re = new Regex(this.tbFindText.Text, RegexOptions.IgnoreCase | RegexOptions.Compiled);
                    }
                    else
                    {
                        re = new Regex(this.tbFindText.Text, RegexOptions.Compiled);
                    }

                    foreach (System.Windows.Forms.ListViewItem lvi in this.listViewFoundItems.CheckedItems)
                    {
                        DataRow dr = lvi.Tag as DataRow;
                        if (dr != null)
                        {
                            // The pattern is rebuilt from the find box at replace time; editing
                            // that box disables Replace until the next search, so the list stays
                            // tied to this pattern.
                            dr[FieldName] = re.Replace((string)dr[FieldName], this.tbReplaceText.Text);
                        }
                    }
                }

            }
            catch (System.Exception ex)
            {
                // Rows written before an exception keep their new values; there is no rollback.
                var ed = new SeldaRio.Forms.ExceptionDialog(ex);
                ed.ShowDialog();
            }
            finally
            {
                this._MainForm.tvMain.EndBulkDataUpdate();
                // Refilling after the bulk update shows the changed texts in the main tree.
                this._MainForm.tvMain.FillTreeView();
            }
        }

        /// <summary>
        /// Clears the previous results first, so an empty search leaves an empty list.
        /// </summary>
        private void SearchByText()
        {
            this.listViewFoundItems.Items.Clear();

            // Returns before Replace is re-enabled; the TextChanged handler has already disabled
            // it.
            if (string.IsNullOrWhiteSpace(this.tbFindText.Text))
            {
                return;
            }

            Regex findText;

            // Only construction can throw ArgumentException for an invalid pattern, so an invalid
            // pattern is reported and the search stops.
            try
            {
                if (this.checkBoxIgnoreCase.Checked)
                {
                    findText = new Regex(this.tbFindText.Text, RegexOptions.IgnoreCase | RegexOptions.Compiled);
                }
                else
                {
                    findText = new Regex(this.tbFindText.Text, RegexOptions.Compiled);
                }
            }
            catch (ArgumentException ex)
            {
                var ed = new SeldaRio.Forms.ExceptionDialog(ex);
                ed.ShowDialog();
                return;
            }

            // Only tables ticked in the text tab's list are scanned, in the list's order.
            foreach (TableItem ti in this.chlTables.CheckedItems)
            {
                foreach (DataRow dr in ti.Table.Rows)
                {
                    string s;
                    // The field read here must agree with the one ReplaceText writes, since both
                    // read the same radio buttons.
                    if (this.rbFindText0.Checked)
                        s = dr["TEXT_0"].ToString();
                    else if (this.rbFindText1.Checked)
                        s = dr["TEXT_1"].ToString();
                    else if (this.rbFindText2.Checked)
                        s = dr["TEXT_2"].ToString();
                    else
                        return;

                    // An unanchored match, so "pump" finds "Main pump 2"; use ^ and $ for
                    // whole-field matches.
                    if (findText.Match(s).Success)
                    {
                        this.listViewFoundItems.Items.Add(new FoundItem(dr));
                    }

                }
            }

            // Results are all pre-checked, so this is true whenever anything was found.
            this.buttonReplace.Enabled = (this.listViewFoundItems.CheckedItems.Count > 0);
        }

        /// <summary>
        /// Lists rows whose integer NO column equals the typed number, for example "42" lists every
        /// NO = 42 row in the ticked tables.
        /// </summary>
        private void SearchByNumber()
        {
            this.listViewFoundItems.Items.Clear();
            if (string.IsNullOrWhiteSpace(this.textBoxNumber.Text))
            {
                return;
            }

            int NO;
            // Text that is not a valid int, such as "4a" or a value beyond Int32, leaves the list
            // empty.
            if (!int.TryParse(this.textBoxNumber.Text, out NO))
            {
                return;
            }

            foreach (TableItem ti in this.checkedListBoxByNumber.CheckedItems)
            {
                // Tables without a NO column are skipped instead of throwing on the lookup.
                if (ti.Table.Columns.Contains("NO"))
                {
                    foreach (DataRow dr in ti.Table.Rows)
                    {
                        // Unboxing to int requires the NO column to hold Int32 values.
                        if ((int)dr["NO"] == NO)
                        {
                            this.listViewFoundItems.Items.Add(new FoundItem(dr));
                        }
                    }
                }
            }

            this.buttonReplace.Enabled = (this.listViewFoundItems.CheckedItems.Count > 0);
        }

        /// <summary>
        /// Clears and refills both lists, so any table check marks the user changed reset to these
        /// defaults.
        /// </summary>
        public void Init(MainForm mainform)
        {
            this._MainForm = mainform;

            this.chlTables.Items.Clear();
            this.chlTables.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Areas"), ConfigDataSetHelper.batchConfigDataSet.BC_AREAS), true);
            this.chlTables.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Classes"), ConfigDataSetHelper.batchConfigDataSet.BC_CLASSES), true);
            this.chlTables.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Properties"), ConfigDataSetHelper.batchConfigDataSet.BC_PROPERTIES), true);
            this.chlTables.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Phases"), ConfigDataSetHelper.batchConfigDataSet.BC_PHASES), true);
            this.chlTables.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Parameters"), ConfigDataSetHelper.batchConfigDataSet.BC_PARAMS), true);
            this.chlTables.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Parameter Types"), ConfigDataSetHelper.batchConfigDataSet.BC_PARAM_TYPES), true);
            this.chlTables.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Enumerations"), ConfigDataSetHelper.batchConfigDataSet.BC_ENUMS), true);
            this.chlTables.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Enumeration Values"), ConfigDataSetHelper.batchConfigDataSet.BC_ENUM_VALS), true);
            this.chlTables.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("PLCs"), ConfigDataSetHelper.batchConfigDataSet.BC_PLCS), true);
            this.chlTables.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Units"), ConfigDataSetHelper.batchConfigDataSet.BC_UNITS), true);
            this.chlTables.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Recipe Texts"), ConfigDataSetHelper.batchConfigDataSet.BC_RECIPE_TEXT), true);

            // The number tab starts with only Properties, Phases and Parameters ticked.
            this.checkedListBoxByNumber.Items.Clear();
            this.checkedListBoxByNumber.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Areas"), ConfigDataSetHelper.batchConfigDataSet.BC_AREAS));
            this.checkedListBoxByNumber.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Classes"), ConfigDataSetHelper.batchConfigDataSet.BC_CLASSES));
            this.checkedListBoxByNumber.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Properties"), ConfigDataSetHelper.batchConfigDataSet.BC_PROPERTIES), true);
            this.checkedListBoxByNumber.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Phases"), ConfigDataSetHelper.batchConfigDataSet.BC_PHASES), true);
            this.checkedListBoxByNumber.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Parameters"), ConfigDataSetHelper.batchConfigDataSet.BC_PARAMS), true);
            this.checkedListBoxByNumber.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Parameter Types"), ConfigDataSetHelper.batchConfigDataSet.BC_PARAM_TYPES));
            this.checkedListBoxByNumber.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Enumerations"), ConfigDataSetHelper.batchConfigDataSet.BC_ENUMS));
            this.checkedListBoxByNumber.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Enumeration Values"), ConfigDataSetHelper.batchConfigDataSet.BC_ENUM_VALS));
            this.checkedListBoxByNumber.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("PLCs"), ConfigDataSetHelper.batchConfigDataSet.BC_PLCS));
            this.checkedListBoxByNumber.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Units"), ConfigDataSetHelper.batchConfigDataSet.BC_UNITS));
            this.checkedListBoxByNumber.Items.Add(new TableItem(LanguageHelper.GetLocalizedText("Recipe Texts"), ConfigDataSetHelper.batchConfigDataSet.BC_RECIPE_TEXT));

        }

        /// <summary>
        /// Passes back the stored MainForm, so the form keeps working after the rebuild.
        /// </summary>
        public void OnCultureChanged(object sender, UICultureChangedEventArgs e)
        {
            Init(_MainForm);
        }


        #region Event Handler

        void buttonSearch_Click(object sender, EventArgs e)
        {
            this.SearchByText();
        }

        /// <summary>
        /// Keeps Replace enabled only while at least one result is checked; the select menu items
        /// also pass through here for each item they change.
        /// </summary>
        void listViewFoundItems_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            this.buttonReplace.Enabled = (this.listViewFoundItems.CheckedItems.Count > 0);
        }

        private void buttonReplace_Click(object sender, EventArgs e)
        {
            // The confirmation text comes from the localized text component, so it follows the UI
            // culture.
            if (MessageBox.Show(this.ltConfirmReplace.ToString(), @"Warning", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                this.ReplaceText();
            }
        }

        /// <summary>
        /// The Close button also has DialogResult OK set in the designer.
        /// </summary>
        private void button2_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void tbFindText_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == 0x0D) //on Return in text field
            {
                this.SearchByText();
            }
        }

        private void buttonFindByNumber_Click(object sender, EventArgs e)
        {
            this.SearchByNumber();
        }

        /// <summary>
        /// Each change raises ItemChecked, which updates the Replace button.
        /// </summary>
        private void selectAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem lvi in listViewFoundItems.Items)
            {
                lvi.Checked = true;
            }
        }

        private void selectNoneToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem lvi in listViewFoundItems.Items)
            {
                lvi.Checked = false;
            }
        }

        private void invertSelectionToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem lvi in listViewFoundItems.Items)
            {
                lvi.Checked = !lvi.Checked;
            }
        }

        /// <summary>
        /// Any edit to the pattern invalidates the current results for replacement, so Replace
        /// waits for a new search.
        /// </summary>
        private void tbFindText_TextChanged(object sender, EventArgs e)
        {
            this.buttonReplace.Enabled = false;
        }
        #endregion
    }




}
