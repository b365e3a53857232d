using Microsoft.VisualBasic.CompilerServices;
namespace SeldaRio.Forms
{
	[DesignerGenerated()]
	 
	public 
	partial class AboutDialog : System.Windows.Forms.Form
	{
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing)
				{
					if (components != null)
					{
						components.Dispose();
					}
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}
		//Erforderlich vom Windows Form-Designer
		private System.ComponentModel.IContainer components;


		//HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
		//Sie kann mit dem Windows Form-Designer erstellt werden.
		//Verwenden Sie nicht den Code-Editor zur Bearbeitung.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AboutDialog));
      this.TabControl = new System.Windows.Forms.TabControl();
      this.TabPageGeneral = new System.Windows.Forms.TabPage();
      this.TableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
      this.LogoPictureBox = new System.Windows.Forms.PictureBox();
      this.LabelProductName = new System.Windows.Forms.Label();
      this.LabelVersion = new System.Windows.Forms.Label();
      this.LabelCopyright = new System.Windows.Forms.Label();
      this.TextBoxDescription = new System.Windows.Forms.TextBox();
      this.LabelCompanyName = new System.Windows.Forms.Label();
      this.LabelContact = new System.Windows.Forms.Label();
      this.TabPageAssamblys = new System.Windows.Forms.TabPage();
      this.ListViewAssamblies = new System.Windows.Forms.ListView();
      this.ColumnHeader1 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
      this.ColumnHeader2 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
      this.ColumnHeader3 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
      this.ColumnHeader4 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
      this.TabPageHostInfo = new System.Windows.Forms.TabPage();
      this.ListViewHostInfo = new System.Windows.Forms.ListView();
      this.ColumnHeader5 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
      this.ColumnHeader6 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
      this.TabPageThirdParty = new System.Windows.Forms.TabPage();
      this.TextBoxThirdParty = new System.Windows.Forms.TextBox();
      this.TabControl.SuspendLayout();
      this.TabPageGeneral.SuspendLayout();
      this.TableLayoutPanel.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)this.LogoPictureBox).BeginInit();
      this.TabPageAssamblys.SuspendLayout();
      this.TabPageHostInfo.SuspendLayout();
      this.TabPageThirdParty.SuspendLayout();
      this.SuspendLayout();
      //
      //TabControl
      //
      this.TabControl.Controls.Add(this.TabPageGeneral);
      this.TabControl.Controls.Add(this.TabPageAssamblys);
      this.TabControl.Controls.Add(this.TabPageHostInfo);
      this.TabControl.Controls.Add(this.TabPageThirdParty);
      resources.ApplyResources(this.TabControl, "TabControl");
      this.TabControl.Name = "TabControl";
      this.TabControl.SelectedIndex = 0;
      //
      //TabPageGeneral
      //
      this.TabPageGeneral.Controls.Add(this.TableLayoutPanel);
      resources.ApplyResources(this.TabPageGeneral, "TabPageGeneral");
      this.TabPageGeneral.Name = "TabPageGeneral";
      this.TabPageGeneral.UseVisualStyleBackColor = true;
      //
      //TableLayoutPanel
      //
      resources.ApplyResources(this.TableLayoutPanel, "TableLayoutPanel");
      this.TableLayoutPanel.Controls.Add(this.LogoPictureBox, 0, 0);
      this.TableLayoutPanel.Controls.Add(this.LabelProductName, 1, 0);
      this.TableLayoutPanel.Controls.Add(this.LabelVersion, 1, 1);
      this.TableLayoutPanel.Controls.Add(this.LabelCopyright, 1, 2);
      this.TableLayoutPanel.Controls.Add(this.TextBoxDescription, 1, 5);
      this.TableLayoutPanel.Controls.Add(this.LabelCompanyName, 1, 3);
      this.TableLayoutPanel.Controls.Add(this.LabelContact, 1, 4);
      this.TableLayoutPanel.Name = "TableLayoutPanel";
      //
      //LogoPictureBox
      //
      resources.ApplyResources(this.LogoPictureBox, "LogoPictureBox");
      this.LogoPictureBox.Name = "LogoPictureBox";
      this.TableLayoutPanel.SetRowSpan(this.LogoPictureBox, 6);
      this.LogoPictureBox.TabStop = false;
      //
      //LabelProductName
      //
      resources.ApplyResources(this.LabelProductName, "LabelProductName");
      this.LabelProductName.Name = "LabelProductName";
      //
      //LabelVersion
      //
      resources.ApplyResources(this.LabelVersion, "LabelVersion");
      this.LabelVersion.Name = "LabelVersion";
      //
      //LabelCopyright
      //
      resources.ApplyResources(this.LabelCopyright, "LabelCopyright");
      this.LabelCopyright.Name = "LabelCopyright";
      //
      //TextBoxDescription
      //
      resources.ApplyResources(this.TextBoxDescription, "TextBoxDescription");
      this.TextBoxDescription.Name = "TextBoxDescription";
      this.TextBoxDescription.ReadOnly = true;
      this.TextBoxDescription.TabStop = false;
      //
      //LabelCompanyName
      //
      resources.ApplyResources(this.LabelCompanyName, "LabelCompanyName");
      this.LabelCompanyName.Name = "LabelCompanyName";
      //
      //LabelContact
      //
      resources.ApplyResources(this.LabelContact, "LabelContact");
      this.LabelContact.Name = "LabelContact";
      //
      //TabPageAssamblys
      //
      this.TabPageAssamblys.Controls.Add(this.ListViewAssamblies);
      resources.ApplyResources(this.TabPageAssamblys, "TabPageAssamblys");
      this.TabPageAssamblys.Name = "TabPageAssamblys";
      this.TabPageAssamblys.UseVisualStyleBackColor = true;
      //
      //ListViewAssamblies
      //
      this.ListViewAssamblies.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {this.ColumnHeader1, this.ColumnHeader2, this.ColumnHeader3, this.ColumnHeader4});
      resources.ApplyResources(this.ListViewAssamblies, "ListViewAssamblies");
      this.ListViewAssamblies.FullRowSelect = true;
      this.ListViewAssamblies.GridLines = true;
      this.ListViewAssamblies.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
      this.ListViewAssamblies.MultiSelect = false;
      this.ListViewAssamblies.Name = "ListViewAssamblies";
      this.ListViewAssamblies.UseCompatibleStateImageBehavior = false;
      this.ListViewAssamblies.View = System.Windows.Forms.View.Details;
      //
      //ColumnHeader1
      //
      resources.ApplyResources(this.ColumnHeader1, "ColumnHeader1");
      //
      //ColumnHeader2
      //
      resources.ApplyResources(this.ColumnHeader2, "ColumnHeader2");
      //
      //ColumnHeader3
      //
      resources.ApplyResources(this.ColumnHeader3, "ColumnHeader3");
      //
      //ColumnHeader4
      //
      resources.ApplyResources(this.ColumnHeader4, "ColumnHeader4");
      //
      //TabPageHostInfo
      //
      this.TabPageHostInfo.Controls.Add(this.ListViewHostInfo);
      resources.ApplyResources(this.TabPageHostInfo, "TabPageHostInfo");
      this.TabPageHostInfo.Name = "TabPageHostInfo";
      this.TabPageHostInfo.UseVisualStyleBackColor = true;
      //
      //ListViewHostInfo
      //
      this.ListViewHostInfo.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {this.ColumnHeader5, this.ColumnHeader6});
      resources.ApplyResources(this.ListViewHostInfo, "ListViewHostInfo");
      this.ListViewHostInfo.FullRowSelect = true;
      this.ListViewHostInfo.GridLines = true;
      this.ListViewHostInfo.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
      this.ListViewHostInfo.MultiSelect = false;
      this.ListViewHostInfo.Name = "ListViewHostInfo";
      this.ListViewHostInfo.UseCompatibleStateImageBehavior = false;
      this.ListViewHostInfo.View = System.Windows.Forms.View.Details;
      //
      //ColumnHeader5
      //
      resources.ApplyResources(this.ColumnHeader5, "ColumnHeader5");
      //
      //ColumnHeader6
      //
      resources.ApplyResources(this.ColumnHeader6, "ColumnHeader6");
      //
      //TabPageThirdParty
      //
      this.TabPageThirdParty.Controls.Add(this.TextBoxThirdParty);
      resources.ApplyResources(this.TabPageThirdParty, "TabPageThirdParty");
      this.TabPageThirdParty.Name = "TabPageThirdParty";
      this.TabPageThirdParty.UseVisualStyleBackColor = true;
      //
      //TextBoxThirdParty
      //
      resources.ApplyResources(this.TextBoxThirdParty, "TextBoxThirdParty");
      this.TextBoxThirdParty.Name = "TextBoxThirdParty";
      this.TextBoxThirdParty.ReadOnly = true;
      //
      //AboutDialog
      //
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.TabControl);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "AboutDialog";
      this.ShowInTaskbar = false;
      this.TabControl.ResumeLayout(false);
      this.TabPageGeneral.ResumeLayout(false);
      this.TableLayoutPanel.ResumeLayout(false);
      this.TableLayoutPanel.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)this.LogoPictureBox).EndInit();
      this.TabPageAssamblys.ResumeLayout(false);
      this.TabPageHostInfo.ResumeLayout(false);
      this.TabPageThirdParty.ResumeLayout(false);
      this.TabPageThirdParty.PerformLayout();
      this.ResumeLayout(false);

		}
    private System.Windows.Forms.TabPage _TabPageGeneral;

    internal virtual System.Windows.Forms.TabPage TabPageGeneral
    {
      get
      {
        return _TabPageGeneral;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        System.EventHandler EnterEventHandler = TabPageGeneral_Enter;
        if (_TabPageGeneral != null)
        {
          _TabPageGeneral.Enter -= EnterEventHandler;
        }
        _TabPageGeneral = value;
        if (_TabPageGeneral != null)
        {
          _TabPageGeneral.Enter += EnterEventHandler;
        }
      }
    }

    private System.Windows.Forms.TableLayoutPanel _TableLayoutPanel;

    internal virtual System.Windows.Forms.TableLayoutPanel TableLayoutPanel
    {
      get
      {
        return _TableLayoutPanel;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _TableLayoutPanel = value;
      }
    }

    private System.Windows.Forms.PictureBox _LogoPictureBox;

    internal virtual System.Windows.Forms.PictureBox LogoPictureBox
    {
      get
      {
        return _LogoPictureBox;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _LogoPictureBox = value;
      }
    }

    private System.Windows.Forms.Label _LabelProductName;

    internal virtual System.Windows.Forms.Label LabelProductName
    {
      get
      {
        return _LabelProductName;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _LabelProductName = value;
      }
    }

    private System.Windows.Forms.Label _LabelVersion;

    internal virtual System.Windows.Forms.Label LabelVersion
    {
      get
      {
        return _LabelVersion;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _LabelVersion = value;
      }
    }

    private System.Windows.Forms.Label _LabelCopyright;

    internal virtual System.Windows.Forms.Label LabelCopyright
    {
      get
      {
        return _LabelCopyright;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _LabelCopyright = value;
      }
    }

    private System.Windows.Forms.TextBox _TextBoxDescription;

    internal virtual System.Windows.Forms.TextBox TextBoxDescription
    {
      get
      {
        return _TextBoxDescription;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _TextBoxDescription = value;
      }
    }

    private System.Windows.Forms.TabPage _TabPageAssamblys;

    internal virtual System.Windows.Forms.TabPage TabPageAssamblys
    {
      get
      {
        return _TabPageAssamblys;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        System.EventHandler EnterEventHandler = TabPageAssamblys_Enter;
        if (_TabPageAssamblys != null)
        {
          _TabPageAssamblys.Enter -= EnterEventHandler;
        }
        _TabPageAssamblys = value;
        if (_TabPageAssamblys != null)
        {
          _TabPageAssamblys.Enter += EnterEventHandler;
        }
      }
    }

    private System.Windows.Forms.Label _LabelCompanyName;

    internal virtual System.Windows.Forms.Label LabelCompanyName
    {
      get
      {
        return _LabelCompanyName;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _LabelCompanyName = value;
      }
    }

    private System.Windows.Forms.Label _LabelContact;

    internal virtual System.Windows.Forms.Label LabelContact
    {
      get
      {
        return _LabelContact;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _LabelContact = value;
      }
    }

    private System.Windows.Forms.TabPage _TabPageHostInfo;

    internal virtual System.Windows.Forms.TabPage TabPageHostInfo
    {
      get
      {
        return _TabPageHostInfo;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        System.EventHandler EnterEventHandler = TabPageHostInfo_Enter;
        if (_TabPageHostInfo != null)
        {
          _TabPageHostInfo.Enter -= EnterEventHandler;
        }
        _TabPageHostInfo = value;
        if (_TabPageHostInfo != null)
        {
          _TabPageHostInfo.Enter += EnterEventHandler;
        }
      }
    }

    private System.Windows.Forms.ListView _ListViewHostInfo;

    internal virtual System.Windows.Forms.ListView ListViewHostInfo
    {
      get
      {
        return _ListViewHostInfo;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _ListViewHostInfo = value;
      }
    }

    private System.Windows.Forms.ColumnHeader _ColumnHeader5;

    internal virtual System.Windows.Forms.ColumnHeader ColumnHeader5
    {
      get
      {
        return _ColumnHeader5;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _ColumnHeader5 = value;
      }
    }

    private System.Windows.Forms.ColumnHeader _ColumnHeader6;

    internal virtual System.Windows.Forms.ColumnHeader ColumnHeader6
    {
      get
      {
        return _ColumnHeader6;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _ColumnHeader6 = value;
      }
    }

    private System.Windows.Forms.ListView _ListViewAssamblies;

    internal virtual System.Windows.Forms.ListView ListViewAssamblies
    {
      get
      {
        return _ListViewAssamblies;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        System.EventHandler DoubleClickEventHandler = ListViewAssamblies_DoubleClick;
        if (_ListViewAssamblies != null)
        {
          _ListViewAssamblies.DoubleClick -= DoubleClickEventHandler;
        }
        _ListViewAssamblies = value;
        if (_ListViewAssamblies != null)
        {
          _ListViewAssamblies.DoubleClick += DoubleClickEventHandler;
        }
      }
    }

    private System.Windows.Forms.ColumnHeader _ColumnHeader1;

    internal virtual System.Windows.Forms.ColumnHeader ColumnHeader1
    {
      get
      {
        return _ColumnHeader1;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _ColumnHeader1 = value;
      }
    }

    private System.Windows.Forms.ColumnHeader _ColumnHeader2;

    internal virtual System.Windows.Forms.ColumnHeader ColumnHeader2
    {
      get
      {
        return _ColumnHeader2;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _ColumnHeader2 = value;
      }
    }

    private System.Windows.Forms.ColumnHeader _ColumnHeader3;

    internal virtual System.Windows.Forms.ColumnHeader ColumnHeader3
    {
      get
      {
        return _ColumnHeader3;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _ColumnHeader3 = value;
      }
    }

    private System.Windows.Forms.TabPage _TabPageThirdParty;

    internal virtual System.Windows.Forms.TabPage TabPageThirdParty
    {
      get
      {
        return _TabPageThirdParty;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _TabPageThirdParty = value;
      }
    }

    private System.Windows.Forms.TextBox _TextBoxThirdParty;

    internal virtual System.Windows.Forms.TextBox TextBoxThirdParty
    {
      get
      {
        return _TextBoxThirdParty;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _TextBoxThirdParty = value;
      }
    }

    private System.Windows.Forms.ColumnHeader _ColumnHeader4;

    internal virtual System.Windows.Forms.ColumnHeader ColumnHeader4
    {
      get
      {
        return _ColumnHeader4;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _ColumnHeader4 = value;
      }
    }

    private System.Windows.Forms.TabControl _TabControl;

    protected virtual System.Windows.Forms.TabControl TabControl
    {
      get
      {
        return _TabControl;
      }

      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set
      {
        _TabControl = value;
      }
    }
	}
}
