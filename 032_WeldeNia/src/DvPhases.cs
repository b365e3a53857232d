/*
 * A data view that lists the phases of one class in a grid bound to the BC_PHASES table, filtered
 * to that class and sorted by NO. Init binds the source and subscribes to the table's new-row
 * event, so added rows get an ID, the class number and a NO. Cleanup removes that subscription.
 * Printing renders the grid under the node's text.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using System.Drawing.Printing;

using SeldaRio.Forms.Printing;
using WeldeNia.Properties;

namespace WeldeNia
{
  /// <summary>
  /// DataView for Phases, with custom dataGridView.
  /// </summary>
  public class DvPhases : DvBase
  {
    #region Fields (8)

    System.ComponentModel.IContainer components;
    private System.Windows.Forms.BindingSource bC_PHASESBindingSource;
    private System.Windows.Forms.DataGridView bC_PHASESDataGridView;
    private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
    private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
    private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
    private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn6;
    private DataGridViewTextBoxColumn COMMENT;

    #endregion Fields

    #region Constructors (1)

    public DvPhases()
      : base()
    {
      InitializeComponent();

      // The three text columns get the native names of the three system cultures at run time,
      // replacing their resource headers.
      this.dataGridViewTextBoxColumn4.HeaderText = LanguageHelper.SystemCulture0.NativeName;
      this.dataGridViewTextBoxColumn5.HeaderText = LanguageHelper.SystemCulture1.NativeName;
      this.dataGridViewTextBoxColumn6.HeaderText = LanguageHelper.SystemCulture2.NativeName;
    }

    #endregion Constructors

    #region Properties (3)

    public override Boolean CanPrint
    {
      get { return true; }
    }

    public override PrintDocument PrintDocument
    {
      get { return PrintHelper.PrintDataGridView(bC_PHASESDataGridView, Node.Text); }
    }

    // The class whose phases are listed: a phase's node lists the phases of its own class.
    private object ClassNo
    {
      // A phase node's row names its class in BC_CLASS_NO. For any other node the row itself is
      // the class, so its NO is used.
      get { return Node is PhaseTreeNode ? Node.Row["BC_CLASS_NO"] : Node.Row["NO"]; }
    }

    #endregion Properties

    #region Methods (5)

    // Private Methods (4)

    private void BC_PHASES_TableNewRow(object sender, DataTableNewRowEventArgs e)
    {
      // ID is counted over the whole table, but NO is counted over the filtered binding source, so
      // NO counts within the current class only.
      e.Row["ID"] = ConfigDataSetHelper.GetNextNumber(Node.ConfigDataSet.BC_PHASES, "ID");
      // Setting the class number also makes the new row match the filter, so it stays visible in
      // the grid.
      e.Row["BC_CLASS_NO"] = ClassNo;
      e.Row["NO"] = ConfigDataSetHelper.GetNextNumber(bC_PHASESBindingSource, "NO");
    }

    void bC_PHASESBindingSource_BindingComplete(object sender, BindingCompleteEventArgs e)
    {
      bC_PHASESDataGridView.AutoResizeColumns();
    }

    protected override void Cleanup()
    {
      base.Cleanup();

      // This undoes the subscription made in Init. Otherwise the shared table would keep raising
      // the event into this view after it closes.
      Node.ConfigDataSet.BC_PHASES.TableNewRow -= BC_PHASES_TableNewRow;
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }  base.Dispose(disposing);
    }

    // Public Methods (1) 

    public override void Init(CustomTreeNode node)
    {
      base.Init(node);

      bC_PHASESBindingSource.DataSource = batchConfigDataSet;
      bC_PHASESBindingSource.Sort = "NO";
      Node.ConfigDataSet.BC_PHASES.TableNewRow += BC_PHASES_TableNewRow;

      // ClassNo is formatted straight into the filter expression.
      bC_PHASESBindingSource.Filter = String.Format("BC_CLASS_NO = {0}", ClassNo);
    }

    #endregion Methods

    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvPhases));
      this.bC_PHASESBindingSource = new System.Windows.Forms.BindingSource(this.components);
      this.bC_PHASESDataGridView = new System.Windows.Forms.DataGridView();
      this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.dataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.dataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.COMMENT = new System.Windows.Forms.DataGridViewTextBoxColumn();
      ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.bC_PHASESBindingSource)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.bC_PHASESDataGridView)).BeginInit();
      this.SuspendLayout();
      // 
      // bC_PHASESBindingSource
      // 
      this.bC_PHASESBindingSource.DataMember = "BC_PHASES";
      this.bC_PHASESBindingSource.DataSource = this.batchConfigDataSet;
      this.bC_PHASESBindingSource.BindingComplete += new System.Windows.Forms.BindingCompleteEventHandler(this.bC_PHASESBindingSource_BindingComplete);
      // 
      // bC_PHASESDataGridView
      // 
      this.bC_PHASESDataGridView.AutoGenerateColumns = false;
      this.bC_PHASESDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      this.bC_PHASESDataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewTextBoxColumn2,
            this.dataGridViewTextBoxColumn4,
            this.dataGridViewTextBoxColumn5,
            this.dataGridViewTextBoxColumn6,
            this.COMMENT});
      this.bC_PHASESDataGridView.DataSource = this.bC_PHASESBindingSource;
      resources.ApplyResources(this.bC_PHASESDataGridView, "bC_PHASESDataGridView");
      this.bC_PHASESDataGridView.Name = "bC_PHASESDataGridView";
      // 
      // dataGridViewTextBoxColumn2
      // 
      this.dataGridViewTextBoxColumn2.DataPropertyName = "NO";
      resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
      this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
      // 
      // dataGridViewTextBoxColumn4
      // 
      this.dataGridViewTextBoxColumn4.DataPropertyName = "TEXT_0";
      resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
      this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
      // 
      // dataGridViewTextBoxColumn5
      // 
      this.dataGridViewTextBoxColumn5.DataPropertyName = "TEXT_1";
      resources.ApplyResources(this.dataGridViewTextBoxColumn5, "dataGridViewTextBoxColumn5");
      this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
      // 
      // dataGridViewTextBoxColumn6
      // 
      this.dataGridViewTextBoxColumn6.DataPropertyName = "TEXT_2";
      resources.ApplyResources(this.dataGridViewTextBoxColumn6, "dataGridViewTextBoxColumn6");
      this.dataGridViewTextBoxColumn6.Name = "dataGridViewTextBoxColumn6";
      // 
      // COMMENT
      // 
      this.COMMENT.DataPropertyName = "COMMENT";
      resources.ApplyResources(this.COMMENT, "COMMENT");
      this.COMMENT.Name = "COMMENT";
      // 
      // DvPhases
      // 
      resources.ApplyResources(this, "$this");
      this.Controls.Add(this.bC_PHASESDataGridView);
      this.Name = "DvPhases";
      this.Controls.SetChildIndex(this.bC_PHASESDataGridView, 0);
      ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.bC_PHASESBindingSource)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.bC_PHASESDataGridView)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();

    }
  }
}
