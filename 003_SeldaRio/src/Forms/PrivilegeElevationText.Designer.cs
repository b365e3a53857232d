using System;
using System.Runtime.CompilerServices;
using SeldaRio.Security;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.Forms
{

	
[DesignerGenerated()]
public partial class PrivilegeElevationText : System.Windows.Forms.UserControl
{
	//UserControl overrides dispose to clean up the component list.
	[System.Diagnostics.DebuggerNonUserCode()]
	protected override void Dispose(bool disposing)
	{
		try
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
		}
		finally
		{
			base.Dispose(disposing);
		}
	}

	//Required by the Windows Form Designer
	private System.ComponentModel.IContainer components;

	//NOTE: The following procedure is required by the Windows Form Designer
	//It can be modified using the Windows Form Designer.  
	//Do not modify it using the code editor.
	[System.Diagnostics.DebuggerStepThrough()]
	private void InitializeComponent()
	{
		System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PrivilegeElevationText));
		this.LabelAdminPrivs = new System.Windows.Forms.LinkLabel();
		this.SuspendLayout();
		//
		//LabelAdminPrivs
		//
		resources.ApplyResources(this.LabelAdminPrivs, "LabelAdminPrivs");
		this.LabelAdminPrivs.ForeColor = System.Drawing.Color.Red;
		this.LabelAdminPrivs.LinkColor = System.Drawing.Color.Red;
		this.LabelAdminPrivs.Name = "LabelAdminPrivs";
		this.LabelAdminPrivs.TabStop = true;
		this.LabelAdminPrivs.VisitedLinkColor = System.Drawing.Color.Maroon;
		//
		//PrivilegeElevationText
		//
		resources.ApplyResources(this, "$this");
		this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		this.Controls.Add(this.LabelAdminPrivs);
		this.Name = "PrivilegeElevationText";
		this.ResumeLayout(false);
	}
	
	private System.Windows.Forms.LinkLabel _LabelAdminPrivs;
	internal virtual System.Windows.Forms.LinkLabel LabelAdminPrivs
	{
		get
		{
			return _LabelAdminPrivs;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			EventHandler handler = this.LabelAdminPrivs_Click;
			if (_LabelAdminPrivs != null)
			{
				_LabelAdminPrivs.Click -= handler;
			}
			_LabelAdminPrivs = value;
			if (_LabelAdminPrivs != null)
			{
				_LabelAdminPrivs.Click += handler;
			}
		}
	}
}
}
