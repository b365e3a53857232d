/*
 * PropertyGrid that marks whatever object it shows with a ReadOnlyAttribute matching its ReadOnly
 * flag, which starts true. It does this each time the selected object changes or the flag is
 * assigned.
 */
using System.ComponentModel;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.Forms
{

public class ReadOnlyPropertyGrid : System.Windows.Forms.PropertyGrid
{
	private bool _readOnly;
	
	public ReadOnlyPropertyGrid() : base()
	{
		_readOnly = true;
	}
	
	public bool ReadOnly
	{
		get
		{
			return _readOnly;
		}
		set
		{
			_readOnly = value;
			SetObjectAsReadOnly(SelectedObject, _readOnly);
		}
	}
	
	protected override void OnSelectedObjectsChanged(System.EventArgs e)
	{
		SetObjectAsReadOnly(SelectedObject, _readOnly);
		base.OnSelectedObjectsChanged(e);
	}
	
	private void SetObjectAsReadOnly(object selectedObject, bool isReadOnly)
	{
		// The attribute is added and the grid refreshed only when the object lacks a
		// ReadOnlyAttribute equal to the current flag.
		if (SelectedObject != null && !TypeDescriptor.GetAttributes(SelectedObject).Contains(new ReadOnlyAttribute(_readOnly)))
		{
			TypeDescriptor.AddAttributes(SelectedObject, new ReadOnlyAttribute(_readOnly));
			Refresh();
		}
		
	}
}
}
