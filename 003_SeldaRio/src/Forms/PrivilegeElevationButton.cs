/*
 * User control that shows a button while the process is not elevated and asks UAC to elevate when
 * the button is clicked. Visibility is rechecked on construction, on Load and whenever AutoVisible
 * is assigned.
 */
using System;
using SeldaRio.Security;

namespace SeldaRio.Forms
{

public partial class PrivilegeElevationButton 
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
			// With AutoVisible off, Visible is left as it is; at design time the control is always
			// shown.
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
	
	public PrivilegeElevationButton() : base()
	{
		
		
		Load += this.PrivilegeElevationButton_Load;
		
		// This call is required by the Windows Form Designer.
		InitializeComponent();
		
		RefreshVisible();
		
	}
	
	private void Button_Click(object sender, EventArgs e)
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

	
	
	private void PrivilegeElevationButton_Load(object sender, EventArgs e)
	{
		// Runs again on Load, when the control is sited and DesignMode can report design time.
		RefreshVisible();
		
	}
}
}
