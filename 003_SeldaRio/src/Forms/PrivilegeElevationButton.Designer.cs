using System;
using System.Runtime.CompilerServices;
using SeldaRio.Security;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.Forms
{

	
[DesignerGenerated()]
public partial class PrivilegeElevationButton : System.Windows.Forms.UserControl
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
		this.Button = new System.Windows.Forms.Button();
		this.SuspendLayout();
		//
		//Button
		//
		this.Button.Dock = System.Windows.Forms.DockStyle.Fill;
		this.Button.ForeColor = System.Drawing.Color.Red;
		this.Button.Location = new System.Drawing.Point(0, 0);
		this.Button.Name = "Button";
		this.Button.Size = new System.Drawing.Size(181, 98);
		this.Button.TabIndex = 0;
		this.Button.Text = "This action requires elevated privileges";
		this.Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
		this.Button.UseVisualStyleBackColor = true;
		//
		//PrivilegeElevationButton
		//
		this.AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 13.0F);
		this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		this.Controls.Add(this.Button);
		this.Name = "PrivilegeElevationButton";
		this.Size = new System.Drawing.Size(181, 98);
		this.ResumeLayout(false);
	}
	
	private System.Windows.Forms.Button _Button;
	internal virtual System.Windows.Forms.Button Button
	{
		get
		{
			return _Button;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			EventHandler handler = this.Button_Click;
			if (_Button != null)
			{
				_Button.Click -= handler;
			}
			_Button = value;
			if (_Button != null)
			{
				_Button.Click += handler;
			}
		}
	}
}
}
