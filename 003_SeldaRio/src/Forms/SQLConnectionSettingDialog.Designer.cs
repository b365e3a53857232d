using System.Data.SqlClient;

namespace SeldaRio.Forms
{
[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
partial class SQLConnectionSettingDialog : global::System.Windows.Forms.Form
{

	// Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
	[global::System.Diagnostics.DebuggerNonUserCode()]
	protected override void Dispose(bool disposing)
	{
		try
		{
			if (disposing && this.components !=  null) {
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
		global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(SQLConnectionSettingDialog));
		this.ButtonCancel = new global::System.Windows.Forms.Button();
		this.ButtonOK = new global::System.Windows.Forms.Button();
		this.Panel1 = new global::System.Windows.Forms.Panel();
		this.SqlDatabaseSelection = new SQLDatabaseSelection();
		this.Panel1.SuspendLayout();
		this.SuspendLayout();
		//
		//ButtonCancel
		//
		resources.ApplyResources(this.ButtonCancel, "ButtonCancel");
		this.ButtonCancel.DialogResult = global::System.Windows.Forms.DialogResult.Cancel;
		this.ButtonCancel.Name = "ButtonCancel";
		this.ButtonCancel.UseVisualStyleBackColor = true;
		//
		//ButtonOK
		//
		resources.ApplyResources(this.ButtonOK, "ButtonOK");
		this.ButtonOK.DialogResult = global::System.Windows.Forms.DialogResult.OK;
		this.ButtonOK.Name = "ButtonOK";
		this.ButtonOK.UseVisualStyleBackColor = true;
		//
		//Panel1
		//
		resources.ApplyResources(this.Panel1, "Panel1");
		this.Panel1.Controls.Add(this.ButtonCancel);
		this.Panel1.Controls.Add(this.ButtonOK);
		this.Panel1.Name = "Panel1";
		//
		//SqlDatabaseSelection
		//
		resources.ApplyResources(this.SqlDatabaseSelection, "SqlDatabaseSelection");
		this.SqlDatabaseSelection.ConnectionString = "Data Source=;Initial Catalog=;Integrated Security=True;Persist Security Info=False";
		this.SqlDatabaseSelection.Database = "";
		this.SqlDatabaseSelection.DataSource = "";
		this.SqlDatabaseSelection.enableCredencialSelection = true;
		this.SqlDatabaseSelection.enableDatabaseSelection = true;
		this.SqlDatabaseSelection.enableServerSelection = true;
		this.SqlDatabaseSelection.Name = "SqlDatabaseSelection";
		this.SqlDatabaseSelection.Password = "";
		this.SqlDatabaseSelection.PersistSecurityInfo = false;
		this.SqlDatabaseSelection.sqlAuthentication = false;
		this.SqlDatabaseSelection.UserID = "";
		this.SqlDatabaseSelection.windowsAuthentication = true;
		//
		//SQLConnectionSettingDialog
		//
		resources.ApplyResources(this, "$this");
		this.AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
		this.ControlBox = false;
		this.Controls.Add(this.Panel1);
		this.Controls.Add(this.SqlDatabaseSelection);
		this.Name = "SQLConnectionSettingDialog";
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
	internal virtual SQLDatabaseSelection SqlDatabaseSelection {
		get { return this._SqlDatabaseSelection; }
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		set { this._SqlDatabaseSelection = value; }
	}
	private SQLDatabaseSelection _SqlDatabaseSelection;
	internal virtual global::System.Windows.Forms.Panel Panel1 {
		get { return this._Panel1; }
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		set { this._Panel1 = value; }
	}
	private global::System.Windows.Forms.Panel _Panel1;
}
}
