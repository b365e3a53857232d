/*
 * Adds a Parameters ribbon panel to a recipe step-phase editor, with one action that copies this
 * step's setpoints to step phases chosen in a dialog and one that resets each setpoint to its
 * parameter's value. The constructor builds the ribbon, keeps a snapshot of the edit tab's panels
 * for EditRibbonPanels, then empties the tab outside design mode. Init must run before either
 * button is clicked, because it stores the step-phase row both handlers read. TableItem pairs a
 * display text with a DataTable.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration;
using System.ComponentModel;

namespace WeldeNia
{
    #region DvParameterBase
    public class DvParameterBase : DvRecipeBase
    {
        RibbonButton ribbonButtonCopyParameters;
        RibbonButton ribbonButtonResetParameters;
        SeldaRio.Localization.LocalizedText ltResetParameters;
        RibbonPanel ribbonPanelParameter;

        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvParameterBase));
            this.ribbonPanelParameter = new System.Windows.Forms.RibbonPanel();
            this.ribbonButtonCopyParameters = new System.Windows.Forms.RibbonButton();
            this.ribbonButtonResetParameters = new System.Windows.Forms.RibbonButton();
            this.ltResetParameters = new SeldaRio.Localization.LocalizedText();
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
            this.SuspendLayout();
            // ribbonTabEdit
            this.ribbonTabEdit.Panels.Add(this.ribbonPanelParameter);
            // ribbonMain
            this.ribbonMain.OrbDropDown.BorderRoundness = 8;
            this.ribbonMain.OrbDropDown.Location = new System.Drawing.Point(0, 0);
            this.ribbonMain.OrbDropDown.Name = "";
            this.ribbonMain.OrbDropDown.Size = new System.Drawing.Size(527, 447);
            this.ribbonMain.OrbDropDown.TabIndex = 0;
            // ribbonPanelParameter
            this.ribbonPanelParameter.ButtonMoreEnabled = false;
            this.ribbonPanelParameter.ButtonMoreVisible = false;
            this.ribbonPanelParameter.Items.Add(this.ribbonButtonCopyParameters);
            this.ribbonPanelParameter.Items.Add(this.ribbonButtonResetParameters);
            this.ribbonPanelParameter.Text = "Parameters";
            // ribbonButtonCopyParameters
            this.ribbonButtonCopyParameters.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonCopyParameters.Image")));
            this.ribbonButtonCopyParameters.MinimumSize = new System.Drawing.Size(80, 0);
            this.ribbonButtonCopyParameters.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonCopyParameters.SmallImage")));
            this.ribbonButtonCopyParameters.Text = "Parameters to Recipes";
            this.ribbonButtonCopyParameters.ToolTip = "Copy Parameters of this Step to other recipes that use the same phase";
            this.ribbonButtonCopyParameters.Click += new System.EventHandler(this.RibbonButtonCopyParameters_Click);
            // ribbonButtonResetParameters
            this.ribbonButtonResetParameters.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonResetParameters.Image")));
            this.ribbonButtonResetParameters.MinimumSize = new System.Drawing.Size(80, 0);
            this.ribbonButtonResetParameters.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonResetParameters.SmallImage")));
            this.ribbonButtonResetParameters.Text = "Reset Parameters";
            this.ribbonButtonResetParameters.Click += new System.EventHandler(this.RibbonButtonResetParameters_Click);
            // ltResetParameters
            this.ltResetParameters.Text = "All parameters of this Step will be reset to their default vallues. Do you want t" +
    "o proceed?";
            // DvParameterBase
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "DvParameterBase";
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        RibbonPanel[] _EditRibbonPanels;
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override RibbonPanel[] EditRibbonPanels { get { return this._EditRibbonPanels; } }

        public DvParameterBase()
        {
            InitializeComponent();
            // Taken before the clear below, so EditRibbonPanels still returns the panels after the
            // tab is emptied.
            _EditRibbonPanels = ribbonTabEdit.Panels.ToArray();
            if (!this.DesignMode) {
                ribbonTabEdit.Panels.Clear();
            }
        }
        #region Methods
        BatchConfigDataSet.BC_STEP_PHASESRow _StepPhaseRow;
        public override void Init(CustomTreeNode node)
        {
            base.Init(node);

            // The cast assumes the node's row is a BC_STEP_PHASESRow; any other row type throws
            // InvalidCastException.
            _StepPhaseRow = (BatchConfigDataSet.BC_STEP_PHASESRow)node.Row;

            ribbonButtonCopyParameters.Enabled = node.CanEdit();
            ribbonButtonResetParameters.Enabled = node.CanEdit();
        }
        #endregion

        #region EventHandlers
        void RibbonButtonCopyParameters_Click(object sender, EventArgs e)
        {
            try {
                RecipePhaseSelectionDialog paramCfgDlg = new RecipePhaseSelectionDialog(_StepPhaseRow);
                // Nothing is copied unless the dialog returns OK; each selected step phase then
                // receives this step's values for the selected parameters.
                if (paramCfgDlg.ShowDialog() == DialogResult.OK) {
                    BatchConfigImporter importer = new BatchConfigImporter(this.batchConfigDataSet);
                    foreach (BatchConfigDataSet.BC_STEP_PHASESRow stepPhase in paramCfgDlg.SelectedStepPhases) {
                        importer.CopySetpoints(this._StepPhaseRow, stepPhase, paramCfgDlg.SelectedParameters);
                    }
                }
            }
            catch (Exception ex) { MessageBox.Show(ex.Message); }
        }

        void RibbonButtonResetParameters_Click(object sender, EventArgs e)
        {
            try
            {
                // Any exception is shown in a message box rather than rethrown.
                if (MessageBox.Show(this.ltResetParameters.ToString(), "Warning", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    foreach (BatchConfigDataSet.BC_STEP_SETPOINTSRow setpoint in this._StepPhaseRow.GetBC_STEP_SETPOINTSRows())
                    {
                        // Each setpoint takes the value of its linked BC_PARAMS row, and the
                        // bindings are refreshed after every setpoint.
                        setpoint.VAL = setpoint.BC_PARAMSRow.VAL;
                        this.ResetBindingSources();
                    }
                }
            }
            catch (Exception ex) { MessageBox.Show(ex.Message); }
        }

        #endregion
    }
    #endregion


    public class TableItem
    {
        private readonly string _Text;
        private DataTable _Table;
        public DataTable Table { get { return _Table; } }
        public string Text { get { return _Text; } }
        public TableItem(string Text, DataTable Table) { _Text = Text; _Table = Table; }
        /// <summary>
        /// Returning the text makes the item display as its label wherever it is shown as a string.
        /// </summary>
        public override string ToString() { return _Text; }
    }

}
