namespace SeldaRio.Forms
{
[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
partial class SQLServerSelectionDialog : global::System.Windows.Forms.Form
{

	// Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
	[global::System.Diagnostics.DebuggerNonUserCode()]
	protected override void Dispose(bool disposing)
	{
		try
		{
			if (disposing && this.components != null) {
				this.components.Dispose();
			}
		}
		finally
		{
			base.Dispose(disposing);
		}
	}

	// Wird vom Windows Form-Designer benötigt.
	private System.ComponentModel.IContainer components;

	// Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
	// Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
	// Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	[global::System.Diagnostics.DebuggerStepThrough()]
	private void InitializeComponent()
	{
		global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(SQLServerSelectionDialog));
		this.ButtonCancel = new global::System.Windows.Forms.Button();
		this.ButtonOK = new global::System.Windows.Forms.Button();
		this.Panel1 = new global::System.Windows.Forms.Panel();
		this.SqlServerSelection = new SQLServerSelection();
		this.Panel1.SuspendLayout();
		this.SuspendLayout();
		//
		//ButtonCancel
		//
		this.ButtonCancel.DialogResult = global::System.Windows.Forms.DialogResult.Cancel;
		resources.ApplyResources(this.ButtonCancel, "ButtonCancel");
		this.ButtonCancel.Name = "ButtonCancel";
		this.ButtonCancel.UseVisualStyleBackColor = true;
		//
		//ButtonOK
		//
		this.ButtonOK.DialogResult = global::System.Windows.Forms.DialogResult.OK;
		resources.ApplyResources(this.ButtonOK, "ButtonOK");
		this.ButtonOK.Name = "ButtonOK";
		this.ButtonOK.UseVisualStyleBackColor = true;
		//
		//Panel1
		//
		this.Panel1.Controls.Add(this.ButtonCancel);
		this.Panel1.Controls.Add(this.ButtonOK);
		resources.ApplyResources(this.Panel1, "Panel1");
		this.Panel1.Name = "Panel1";
		//
		//SqlServerSelection
		//
		resources.ApplyResources(this.SqlServerSelection, "SqlServerSelection");
		this.SqlServerSelection.ConnectionString = "Data Source=;Integrated Security=True;Persist Security Info=False";
		this.SqlServerSelection.DataSource = "";
		this.SqlServerSelection.enableCredencialSelection = true;
		this.SqlServerSelection.enableDatabaseSelection = true;
		this.SqlServerSelection.enableServerSelection = true;
		this.SqlServerSelection.Name = "SqlServerSelection";
		this.SqlServerSelection.Password = "";
		this.SqlServerSelection.PersistSecurityInfo = false;
		this.SqlServerSelection.sqlAuthentication = false;
		this.SqlServerSelection.UserID = "";
		this.SqlServerSelection.windowsAuthentication = true;
		//
		//SQLServerSelectionDialog
		//
		resources.ApplyResources(this, "$this");
		this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		this.ControlBox = false;
		this.Controls.Add(this.Panel1);
		this.Controls.Add(this.SqlServerSelection);
		this.Name = "SQLServerSelectionDialog";
		this.Panel1.ResumeLayout(false);
		this.ResumeLayout(false);
		this.PerformLayout();
	}

	private global::System.Windows.Forms.Button _ButtonCancel;
	private global::System.Windows.Forms.Button ButtonCancel {
		get { return this._ButtonCancel; }
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		set {
			global::System.EventHandler value_Click = this.ButtonCancel_Click;
			global::System.Windows.Forms.Button tmp_ButtonCancel = this._ButtonCancel;
			if (tmp_ButtonCancel != null) {
				tmp_ButtonCancel.Click -= value_Click;
			}
			this._ButtonCancel = value;
			tmp_ButtonCancel = this._ButtonCancel;
			if (tmp_ButtonCancel != null) {
				tmp_ButtonCancel.Click += value_Click;
			}
		}
	}
	private global::System.Windows.Forms.Button _ButtonOK;
	private global::System.Windows.Forms.Button ButtonOK {
		get { return this._ButtonOK; }
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		set {
			global::System.EventHandler value_Click = this.ButtonOK_Click;
			global::System.Windows.Forms.Button tmp_ButtonOK = this._ButtonOK;
			if (tmp_ButtonOK != null) {
				tmp_ButtonOK.Click -= value_Click;
			}
			this._ButtonOK = value;
			tmp_ButtonOK = this._ButtonOK;
			if (tmp_ButtonOK != null) {
				tmp_ButtonOK.Click += value_Click;
			}
		}
	}
	internal virtual global::System.Windows.Forms.Panel Panel1 {
		get { return this._Panel1; }
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		set { this._Panel1 = value; }
	}
	private global::System.Windows.Forms.Panel _Panel1;
	internal virtual SQLServerSelection SqlServerSelection {
		get { return this._SqlServerSelection; }
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		set { this._SqlServerSelection = value; }
	}
	private SQLServerSelection _SqlServerSelection;
}
}
