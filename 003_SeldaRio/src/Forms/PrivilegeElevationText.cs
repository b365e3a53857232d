/*
 * Link label control that is hidden once UAC.IsElevatedProcess() returns true and, when clicked,
 * asks UAC to elevate, showing any failure in an ExceptionDialog.
 */
using System;
using SeldaRio.Security;

namespace SeldaRio.Forms
{

public partial class PrivilegeElevationText
{
	
	private bool _AutoVisible = true;
	public bool AutoVisible
	{
		get
		{
			return _AutoVisible;
		}
		set
		{
			_AutoVisible = value;
			RefreshVisible();
		}
	}
	
	private void RefreshVisible()
	{
		
		// Special case for design time
		if (DesignMode)
		{
			Visible = true;
		}
		else
		{
			if (AutoVisible)
			{
				if (UAC.IsElevatedProcess())
				{
					Visible = false;
				}
				else
				{
					Visible = true;
				}
			}
		}
		
		
	}
	
	public PrivilegeElevationText() : base()
	{
		
		
		
		// This call is required by the Windows Form Designer.
		InitializeComponent();
		
		// Visibility is computed here and again whenever AutoVisible is assigned; turning
		// AutoVisible off keeps the current Visible value.
		RefreshVisible();
		
	}

	
	private void LabelAdminPrivs_Click(object sender, EventArgs e)
	{
		try
		{
			UAC.ElevateCurrentProcess();
		}
		catch (Exception ex)
		{
			ExceptionDialog dlg = new ExceptionDialog(ex);
			dlg.ShowDialog();
		}
	}
}
}
