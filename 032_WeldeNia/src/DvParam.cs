/*
 * Edits one parameter row of the batch configuration. The designer part binds the text boxes to
 * BC_PARAMS through a binding source, and Init points that source at the node's row. The
 * constructor hooks the type and display combo boxes to localized enum tables. Each change of the
 * parameter type rebuilds the value editor in panelValueControl, and time types may first rewrite
 * the row's engineering unit. Two ribbon buttons open selection dialogs that copy chosen columns
 * to sibling parameters, or default setpoints to recipe step phases.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using SeldaRio.Localization;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration;
using static SeldaRio.Tools.DataTableTools;
using SeldaRio.Forms;

namespace WeldeNia
{
    public partial class DvParam : DvBase
    {
        public override bool CanPrint { get { return true; } }
        /// <summary>
        /// Builds a new print document from this control each time the property is read, with the
        /// node's text as its title.
        /// </summary>
        public override System.Drawing.Printing.PrintDocument PrintDocument { get { return SeldaRio.Forms.Printing.PrintHelper.PrintControl(this, base.Node.Text); } }   
 
        public DvParam()
        {
            InitializeComponent();            

            // Copies the ribbon panels out before the tab is cleared, so EditRibbonPanels can
            // still hand them to the host while this tab stays empty at run time.
            _EditRibbonPanels = ribbonTabEdit.Panels.ToArray();
            if (!DesignMode) ribbonTabEdit.Panels.Clear();
            
            // The three language text boxes are headed with the native names of the three system
            // cultures, in the same order as TEXT_0 to TEXT_2.
            labelText0.Text = LanguageHelper.SystemCulture0.NativeName;
            labelText1.Text = LanguageHelper.SystemCulture1.NativeName;
            labelText2.Text = LanguageHelper.SystemCulture2.NativeName;            

            // ValueMember and DisplayMember are set before DataSource, so the list binds to the
            // right columns. Setting DataSource may already raise SelectedIndexChanged, which
            // RefreshValueControl ignores while Node is still null.
            bC_PARAM_TYPEComboBox.ValueMember = "Value";
            bC_PARAM_TYPEComboBox.DisplayMember = "Name";
            // SelectedValue writes the enum value back into the row's BC_PARAM_TYPE column, so
            // choosing a type both edits the row and rebuilds the value editor.
            bC_PARAM_TYPEComboBox.DataBindings.Add("SelectedValue", this.bC_PARAMSBindingSource, "BC_PARAM_TYPE");
            bC_PARAM_TYPEComboBox.DataSource = new LocalizedEnumerationDatatable(typeof(EnumParameterType));

            bC_PARAM_VISUComboBox.ValueMember = "Value";
            bC_PARAM_VISUComboBox.DisplayMember = "Name";
            bC_PARAM_VISUComboBox.DataBindings.Add("SelectedValue", this.bC_PARAMSBindingSource, "BC_PARAM_VISU");
            bC_PARAM_VISUComboBox.DataSource = new LocalizedEnumerationDatatable(typeof(EnumParameterVisuType));


        }

        private void bC_PARAM_TYPEComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            RefreshValueControl();
        }

        /// <summary>
        /// Replaces the value editor to suit the selected parameter type. It does nothing until
        /// both a type is selected and a node is set.
        /// </summary>
        private void RefreshValueControl()
        {
            if (bC_PARAM_TYPEComboBox.SelectedValue == null) return;
            if (this.Node == null) return;
            
            panelValueControl.Controls.Clear();
            Control valueControl = null;

            // Enumeration, material type and material get their own editors. The four time types
            // set a matching unit first and then share the plain value editor, as do all other
            // types.
            switch ((EnumParameterType)bC_PARAM_TYPEComboBox.SelectedValue)
            {
                case EnumParameterType.Enumeration:
                    valueControl = new DvParam_Enumeration(this.batchConfigDataSet, this.Node.Row);
                    break;
                case EnumParameterType.MaterialType:
                    valueControl = new DvParam_MaterialType(this.batchConfigDataSet, this.Node.Row);
                    break;
                case EnumParameterType.Material:
                    valueControl = new DvParam_Material(this.batchConfigDataSet, this.Node.Row);
                    break;
                case EnumParameterType.TimeInSeconds:
                    TrySetUomSeconds();
                    valueControl = new DvParam_Value(this.batchConfigDataSet, this.Node.Row);
                    break;
                case EnumParameterType.TimeInMinutes:
                    TrySetUomMinutes();
                    valueControl = new DvParam_Value(this.batchConfigDataSet, this.Node.Row);
                    break;
                case EnumParameterType.TimeInHours:
                    TrySetUomHours();
                    valueControl = new DvParam_Value(this.batchConfigDataSet, this.Node.Row);
                    break;
                case EnumParameterType.TimeInDays:
                    TrySetUomDays();
                    valueControl = new DvParam_Value(this.batchConfigDataSet, this.Node.Row);
                    break;
                default:
                    valueControl = new DvParam_Value(this.batchConfigDataSet, this.Node.Row);
                    break;
            }

            panelValueControl.Controls.Add(valueControl);
            valueControl.Dock = DockStyle.Fill;
            // The editor is enabled only when the node allows editing, so read-only nodes still
            // show their value.
            valueControl.Enabled = this.Node.CanEdit();
        }

        /// <summary>
        /// Sets the row's unit to a seconds unit unless it already reads "sec" in any case. When
        /// both "sec" and "Sec" exist in BC_ENG_UNITS, the second assignment wins, leaving "Sec".
        /// </summary>
        private void TrySetUomSeconds()
        {
            // A read-only node keeps its unit untouched.
            if (!Node.CanEdit()) return;
            if (Node.Row["BC_ENG_UNIT_TEXT"].ToString().ToLower() == "sec") return;
            BatchConfigDataSet.BC_ENG_UNITSRow uomRow = batchConfigDataSet.BC_ENG_UNITS.FindByTEXT_0("sec");
            if (uomRow != null) Node.Row["BC_ENG_UNIT_TEXT"] = uomRow["TEXT_0"];
            uomRow = batchConfigDataSet.BC_ENG_UNITS.FindByTEXT_0("Sec");
            if (uomRow != null) Node.Row["BC_ENG_UNIT_TEXT"] = uomRow["TEXT_0"];
        }

        /// <summary>
        /// Same pattern as the seconds case, for "min" and "Min"; the last unit found is the one
        /// kept.
        /// </summary>
        private void TrySetUomMinutes()
        {
            if (!Node.CanEdit()) return;
            if (Node.Row["BC_ENG_UNIT_TEXT"].ToString().ToLower() == "min") return;
            BatchConfigDataSet.BC_ENG_UNITSRow uomRow = batchConfigDataSet.BC_ENG_UNITS.FindByTEXT_0("min");
            if (uomRow != null) Node.Row["BC_ENG_UNIT_TEXT"] = uomRow["TEXT_0"];
            uomRow = batchConfigDataSet.BC_ENG_UNITS.FindByTEXT_0("Min");
            if (uomRow != null) Node.Row["BC_ENG_UNIT_TEXT"] = uomRow["TEXT_0"];
        }

        /// <summary>
        /// Skips rows already set to "h" or "hour" in any case. Otherwise it tries "h", "hour" and
        /// "hours" in turn; for example, if all three exist, the row ends up with "hours".
        /// </summary>
        private void TrySetUomHours()
        {
            if (!Node.CanEdit()) return;
            if (Node.Row["BC_ENG_UNIT_TEXT"].ToString().ToLower() == "h") return;
            if (Node.Row["BC_ENG_UNIT_TEXT"].ToString().ToLower() == "hour") return;
            BatchConfigDataSet.BC_ENG_UNITSRow uomRow = batchConfigDataSet.BC_ENG_UNITS.FindByTEXT_0("h");
            if (uomRow != null) Node.Row["BC_ENG_UNIT_TEXT"] = uomRow["TEXT_0"];
            uomRow = batchConfigDataSet.BC_ENG_UNITS.FindByTEXT_0("hour");
            if (uomRow != null) Node.Row["BC_ENG_UNIT_TEXT"] = uomRow["TEXT_0"];
            uomRow = batchConfigDataSet.BC_ENG_UNITS.FindByTEXT_0("hours");
            if (uomRow != null) Node.Row["BC_ENG_UNIT_TEXT"] = uomRow["TEXT_0"];
        }

        /// <summary>
        /// Has no early return for a unit that is already set: whenever the node is editable, a
        /// found "day" or "days" unit is written again.
        /// </summary>
        private void TrySetUomDays()
        {
            if (!Node.CanEdit()) return;
            BatchConfigDataSet.BC_ENG_UNITSRow uomRow = batchConfigDataSet.BC_ENG_UNITS.FindByTEXT_0("day");
            if (uomRow != null) Node.Row["BC_ENG_UNIT_TEXT"] = uomRow["TEXT_0"];
            uomRow = batchConfigDataSet.BC_ENG_UNITS.FindByTEXT_0("days");
            if (uomRow != null) Node.Row["BC_ENG_UNIT_TEXT"] = uomRow["TEXT_0"];
            uomRow = batchConfigDataSet.BC_ENG_UNITS.FindByTEXT_0("days");
            if (uomRow != null) Node.Row["BC_ENG_UNIT_TEXT"] = uomRow["TEXT_0"];
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Rebinds the text boxes to this node's row, then builds the value editor.
        /// RefreshValueControl returns early while Node is null, so it runs after base.Init.
        /// </summary>
        public override void Init(CustomTreeNode node)
        {
            base.Init(node);
            this.bC_PARAMSBindingSource.DataSource = node.Row;

            RefreshValueControl();
            // Both copy buttons follow the node's edit right, so read-only nodes cannot push
            // values elsewhere.
            ribbonButtonCopyToParameters.Enabled = (node.CanEdit());
            ribbonButtonCopyToRecipes.Enabled = (node.CanEdit());
        }

        /// <summary>
        /// The ribbon panels that will be added to the controls ribbon
        /// </summary>
        public override RibbonPanel[] EditRibbonPanels { get { return _EditRibbonPanels; } }

        /// <summary>
        /// Lets the user copy chosen columns of this parameter to other parameters of the same
        /// class. Any exception is shown as a message rather than thrown.
        /// </summary>
        private void buttonCopyToParameters_Click(object sender, EventArgs e)
        {
            try
            {
                BatchConfigDataSet.BC_PARAMSRow paramRow = (BatchConfigDataSet.BC_PARAMSRow)Node.Row;  
                BatchConfigDataSet.BC_CLASSESRow classRow = paramRow.BC_PHASESRow.BC_CLASSESRow;

                List<BatchConfigDataSet.BC_PARAMSRow> paramRowList = new List<BatchConfigDataSet.BC_PARAMSRow>();
                // Walks every phase of the owning class, so parameters in other phases are offered
                // too.
                foreach (BatchConfigDataSet.BC_PHASESRow phaseRow in classRow.GetBC_PHASESRows())
                {
                    foreach (BatchConfigDataSet.BC_PARAMSRow tmpParamRow in phaseRow.GetBC_PARAMSRows())
                    {
                        // The non-short-circuit OR matches a row when any one of its three
                        // language texts equals this row's text in that language. The current row
                        // matches itself and is preselected.
                        if (tmpParamRow.TEXT_0 == paramRow.TEXT_0 | tmpParamRow.TEXT_1 == paramRow.TEXT_1 | tmpParamRow.TEXT_2 == paramRow.TEXT_2)
                        {
                            paramRowList.Add(tmpParamRow);
                        }
                    }
                }

                // These seven columns are the preselected properties; the dialog may narrow them.
                List<DataColumn> columnList = new List<DataColumn>();
                columnList.Add(Node.Row.Table.Columns["MAX_VAL"]);
                columnList.Add(Node.Row.Table.Columns["MIN_VAL"]);
                columnList.Add(Node.Row.Table.Columns["VAL"]);
                columnList.Add(Node.Row.Table.Columns["COMMENT"]);
                columnList.Add(Node.Row.Table.Columns["BC_ENUM_NO"]);
                columnList.Add(Node.Row.Table.Columns["BC_ENG_UNIT_TEXT"]);
                columnList.Add(Node.Row.Table.Columns["BC_PARAM_TYPE"]);

                ParameterSelectionDialog dialog = new ParameterSelectionDialog(paramRow);
                dialog.SelectedParametersProperties = columnList.ToArray();
                dialog.SelectedParameters = paramRowList.ToArray();
                // Only on OK are the values written, taken column by column from this row into
                // each row the user kept selected.
                if (dialog.ShowDialog() == DialogResult.OK)
                {
                    foreach (BatchConfigDataSet.BC_PARAMSRow selectedParamRow in dialog.SelectedParameters)
                    {
                        foreach (DataColumn columnToCopy in dialog.SelectedParametersProperties)
                        {
                            selectedParamRow[columnToCopy.ColumnName] = paramRow[columnToCopy.ColumnName];
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Unlike the parameter copy, the dialog is shown outside the try block, so only the
        /// setpoint writing is guarded by the message box.
        /// </summary>
        private void ButtonCopyToRecipes_Click(object sender, EventArgs e)
        {
            BatchConfigDataSet.BC_PARAMSRow paramRow = (BatchConfigDataSet.BC_PARAMSRow)Node.Row; ;   // ParamRow belonging to this UserControl 
            BatchConfigDataSet.BC_PHASESRow phaseRow = paramRow.BC_PHASESRow;                       // PhaseRow belonging to ParamRow
            BatchConfigDataSet.BC_CLASSESRow classRow = phaseRow.BC_CLASSESRow;                     // ClassRow belonging to PhaseRow

            RecipePhaseSelectionDialog dialog = new RecipePhaseSelectionDialog(phaseRow, paramRow); // Dialog for selecting recipephases
            
            if (dialog.ShowDialog() == DialogResult.OK)
            {
                try
                {                    
                    // BatchConfigImporter supports setting setpoints
                    BatchConfigImporter batchConfig = new BatchConfigImporter(batchConfigDataSet);
                    foreach (BatchConfigDataSet.BC_STEP_PHASESRow stepPhaseRow in dialog.SelectedStepPhases) 
                    {
                        // SetSetpointsToDefault assignes all the selectedParams to the current selectedStepPhase
                        batchConfig.SetSetpointsToDefault(stepPhaseRow, dialog.SelectedParameters);
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
            }
        }

    }
}
