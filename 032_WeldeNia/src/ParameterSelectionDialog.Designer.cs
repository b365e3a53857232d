namespace WeldeNia
{
	partial class ParameterSelectionDialog
	{
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ParameterSelectionDialog));
			this.groupBoxParameters = new System.Windows.Forms.GroupBox();
			this.listViewParameters = new System.Windows.Forms.ListView();
			this.columnHeaderName = new System.Windows.Forms.ColumnHeader();
			this.columnHeaderValue = new System.Windows.Forms.ColumnHeader();
			this.panelButtons = new System.Windows.Forms.Panel();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.arrowShape1 = new SeldaRio.Forms.ArrowShape();
			this.groupBoxRecipePhases = new System.Windows.Forms.GroupBox();
			this.batchConfigTreeView = new WeldeNia.BatchConfigTreeView();
			this.splitContainer1 = new System.Windows.Forms.SplitContainer();
			this.labelDescription = new System.Windows.Forms.Label();
			this.groupBoxParameters.SuspendLayout();
			this.panelButtons.SuspendLayout();
			this.groupBoxRecipePhases.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
			this.splitContainer1.Panel1.SuspendLayout();
			this.splitContainer1.Panel2.SuspendLayout();
			this.splitContainer1.SuspendLayout();
			this.SuspendLayout();
			// 
			// groupBoxParameters
			// 
			this.groupBoxParameters.Controls.Add(this.listViewParameters);
			resources.ApplyResources(this.groupBoxParameters, "groupBoxParameters");
			this.groupBoxParameters.Name = "groupBoxParameters";
			this.groupBoxParameters.TabStop = false;
			// 
			// listViewParameters
			// 
			this.listViewParameters.CheckBoxes = true;
			this.listViewParameters.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
				this.columnHeaderName,
				this.columnHeaderValue});
			resources.ApplyResources(this.listViewParameters, "listViewParameters");
			this.listViewParameters.HideSelection = false;
			this.listViewParameters.Name = "listViewParameters";
			this.listViewParameters.UseCompatibleStateImageBehavior = false;
			this.listViewParameters.View = System.Windows.Forms.View.Details;
			// 
			// columnHeaderName
			// 
			resources.ApplyResources(this.columnHeaderName, "columnHeaderName");
			// 
			// columnHeaderValue
			// 
			resources.ApplyResources(this.columnHeaderValue, "columnHeaderValue");
			// 
			// panelButtons
			// 
			this.panelButtons.Controls.Add(this.buttonOK);
			this.panelButtons.Controls.Add(this.buttonCancel);
			resources.ApplyResources(this.panelButtons, "panelButtons");
			this.panelButtons.Name = "panelButtons";
			// 
			// buttonOK
			// 
			resources.ApplyResources(this.buttonOK, "buttonOK");
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.UseVisualStyleBackColor = true;
			this.buttonOK.Click += new System.EventHandler(this.ButtonOK_Click);
			// 
			// buttonCancel
			// 
			resources.ApplyResources(this.buttonCancel, "buttonCancel");
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.UseVisualStyleBackColor = true;
			this.buttonCancel.Click += new System.EventHandler(this.ButtonCancel_Click);
			// 
			// arrowShape1
			// 
			this.arrowShape1.ArrowDirection = System.Windows.Forms.ArrowDirection.Down;
			this.arrowShape1.ArrowHeadSize = 10;
			resources.ApplyResources(this.arrowShape1, "arrowShape1");
			this.arrowShape1.LineWidth = 5;
			this.arrowShape1.Name = "arrowShape1";
			// 
			// groupBoxRecipePhases
			// 
			this.groupBoxRecipePhases.Controls.Add(this.batchConfigTreeView);
			resources.ApplyResources(this.groupBoxRecipePhases, "groupBoxRecipePhases");
			this.groupBoxRecipePhases.Name = "groupBoxRecipePhases";
			this.groupBoxRecipePhases.TabStop = false;
			// 
			// batchConfigTreeView
			// 
			this.batchConfigTreeView.AllowDrop = true;
			this.batchConfigTreeView.CheckBoxes = true;
			this.batchConfigTreeView.Data = null;
			resources.ApplyResources(this.batchConfigTreeView, "batchConfigTreeView");
			this.batchConfigTreeView.iconSize = default(SeldaRio.BatchXpert.Forms.IconSizeType);
			this.batchConfigTreeView.InternalDragDropHandling = true;
			this.batchConfigTreeView.Name = "batchConfigTreeView";
			// 
			// splitContainer1
			// 
			resources.ApplyResources(this.splitContainer1, "splitContainer1");
			this.splitContainer1.Name = "splitContainer1";
			// 
			// splitContainer1.Panel1
			// 
			this.splitContainer1.Panel1.Controls.Add(this.groupBoxParameters);
			this.splitContainer1.Panel1.Controls.Add(this.arrowShape1);
			this.splitContainer1.Panel1.Controls.Add(this.labelDescription);
			// 
			// splitContainer1.Panel2
			// 
			this.splitContainer1.Panel2.Controls.Add(this.groupBoxRecipePhases);
			// 
			// labelDescription
			// 
			resources.ApplyResources(this.labelDescription, "labelDescription");
			this.labelDescription.Name = "labelDescription";
			// 
			// ParameterSelectionDialog
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panelButtons);
			this.Controls.Add(this.splitContainer1);
			this.Name = "ParameterSelectionDialog";
			this.groupBoxParameters.ResumeLayout(false);
			this.panelButtons.ResumeLayout(false);
			this.groupBoxRecipePhases.ResumeLayout(false);
			this.splitContainer1.Panel1.ResumeLayout(false);
			this.splitContainer1.Panel1.PerformLayout();
			this.splitContainer1.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
			this.splitContainer1.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		private System.Windows.Forms.GroupBox groupBoxParameters;
		private System.Windows.Forms.Panel panelButtons;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;
		private SeldaRio.Forms.ArrowShape arrowShape1;
		private System.Windows.Forms.GroupBox groupBoxRecipePhases;
		private BatchConfigTreeView batchConfigTreeView;
		private System.Windows.Forms.ListView listViewParameters;
		private System.Windows.Forms.ColumnHeader columnHeaderName;
		private System.Windows.Forms.ColumnHeader columnHeaderValue;
		private System.Windows.Forms.SplitContainer splitContainer1;
		private System.Windows.Forms.Label labelDescription;
	}
}
