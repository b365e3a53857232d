namespace SeldaRio.Forms
{
[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
partial class CultureSelectionDialog : global::System.Windows.Forms.Form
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
		this.components = new global::System.ComponentModel.Container();
		global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(CultureSelectionDialog));
		this.ListViewCultures = new global::System.Windows.Forms.ListView();
		this.ColumnHeader1 = new global::System.Windows.Forms.ColumnHeader();
		this.ImageListCultures = new global::System.Windows.Forms.ImageList(this.components);
		this.ButtonChangeCulture = new global::System.Windows.Forms.Button();
		this.SuspendLayout();
		//
		//ListViewCultures
		//
		this.ListViewCultures.Columns.AddRange(new global::System.Windows.Forms.ColumnHeader[] { this.ColumnHeader1 });
		this.ListViewCultures.HideSelection = false;
		resources.ApplyResources(this.ListViewCultures, "ListViewCultures");
		this.ListViewCultures.MultiSelect = false;
		this.ListViewCultures.Name = "ListViewCultures";
		this.ListViewCultures.SmallImageList = this.ImageListCultures;
		this.ListViewCultures.StateImageList = this.ImageListCultures;
		this.ListViewCultures.UseCompatibleStateImageBehavior = false;
		this.ListViewCultures.View = global::System.Windows.Forms.View.List;
		//
		//ColumnHeader1
		//
		resources.ApplyResources(this.ColumnHeader1, "ColumnHeader1");
		//
		//ImageListCultures
		//
		this.ImageListCultures.ImageStream = (global::System.Windows.Forms.ImageListStreamer)(resources.GetObject("ImageListCultures.ImageStream"));
		this.ImageListCultures.TransparentColor = global::System.Drawing.Color.Transparent;
		this.ImageListCultures.Images.SetKeyName(0, "iv");
		this.ImageListCultures.Images.SetKeyName(1, "en");
		this.ImageListCultures.Images.SetKeyName(2, "de");
		this.ImageListCultures.Images.SetKeyName(3, "es");
		this.ImageListCultures.Images.SetKeyName(4, "pt");
		this.ImageListCultures.Images.SetKeyName(5, "pl");
		this.ImageListCultures.Images.SetKeyName(6, "fr");
		this.ImageListCultures.Images.SetKeyName(7, "ru");
		//
		//ButtonChangeCulture
		//
		resources.ApplyResources(this.ButtonChangeCulture, "ButtonChangeCulture");
		this.ButtonChangeCulture.Name = "ButtonChangeCulture";
		this.ButtonChangeCulture.UseVisualStyleBackColor = true;
		//
		//CultureSelectionDialog
		//
		resources.ApplyResources(this, "$this");
		this.AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
		this.Controls.Add(this.ButtonChangeCulture);
		this.Controls.Add(this.ListViewCultures);
		this.FormBorderStyle = global::System.Windows.Forms.FormBorderStyle.FixedDialog;
		this.MaximizeBox = false;
		this.MinimizeBox = false;
		this.Name = "CultureSelectionDialog";
		this.ShowIcon = false;
		this.ShowInTaskbar = false;
		this.ResumeLayout(false);

	}
	internal virtual global::System.Windows.Forms.ListView ListViewCultures {
		get { return this._ListViewCultures; }
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		set { this._ListViewCultures = value; }
	}
	private global::System.Windows.Forms.ListView _ListViewCultures;

	internal virtual global::System.Windows.Forms.ColumnHeader ColumnHeader1 {
		get { return this._ColumnHeader1; }
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		set { this._ColumnHeader1 = value; }
	}
	private global::System.Windows.Forms.ColumnHeader _ColumnHeader1;
	private global::System.Windows.Forms.Button _ButtonChangeCulture;
	internal virtual global::System.Windows.Forms.Button ButtonChangeCulture {
		get { return this._ButtonChangeCulture; }
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		set {
			global::System.EventHandler value_Click = this.ButtonChangeCulture_Click;
			global::System.Windows.Forms.Button tmp_ButtonChangeCulture = this._ButtonChangeCulture;
			if (tmp_ButtonChangeCulture != null) {
				tmp_ButtonChangeCulture.Click -= value_Click;
			}
			this._ButtonChangeCulture = value;
			tmp_ButtonChangeCulture = this._ButtonChangeCulture;
			if (tmp_ButtonChangeCulture != null) {
				tmp_ButtonChangeCulture.Click += value_Click;
			}
		}
	}
	private global::System.Windows.Forms.ImageList _ImageListCultures;
	internal virtual global::System.Windows.Forms.ImageList ImageListCultures {
		get { return this._ImageListCultures; }
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		set { this._ImageListCultures = value; }
	}
}
}
