/*
 * Expander whose header is a Button: clicking the button flips the inherited isExpanded flag, and
 * the button's image follows that flag, taken from CollapsedIcon or ExpandedIcon. The image is
 * reapplied whenever either icon is assigned and after the OnExpanded and OnCollabsed overrides
 * run, so callers never have to refresh it themselves.
 */
namespace SeldaRio.Forms
{

public class ButtonExpander : ExpanderBaseControl<System.Windows.Forms.Button>
{
	
	private System.Windows.Forms.Button _Button;
	
	[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content)]
	[System.ComponentModel.Localizable(true)]
	public System.Windows.Forms.Button ExpanderButton
	{
		get
		{
			return _Button;
		}
	}
	
	[System.ComponentModel.Localizable(true)]
	public string ExpenderButtonText
	{
		get
		{
			return _Button.Text;
		}
		set
		{
			_Button.Text = value;
		}
	}
	
	private System.Drawing.Image _CollapsedIcon;
	
	public System.Drawing.Image CollapsedIcon
	{
		get
		{
			return _CollapsedIcon;
		}
		set
		{
			_CollapsedIcon = value;
			ApplyIcon();
		}
	}
	
	private System.Drawing.Image _ExpandedIcon;
	
	public System.Drawing.Image ExpandedIcon
	{
		get
		{
			return _ExpandedIcon;
		}
		set
		{
			_ExpandedIcon = value;
			ApplyIcon();
		}
	}
	
	private System.Windows.Forms.Control ExpanderControl
	{
		get
		{
			return _Button;
		}
		set
		{
			_Button = (System.Windows.Forms.Button)value;
		}
	}
	
	public ButtonExpander() : base()
	{
		// GetExtenderControl hands back the existing button if one was already made, so the Click
		// handler is attached only once per button however often it is called.
		_Button = GetExtenderControl();
		_Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
		_Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
		_Button.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
	}
	
	private void ApplyIcon()
	{
		// Assigning null to an icon leaves the button with no image while it is in that state.
		if (isExpanded)
		{
			_Button.Image = _ExpandedIcon;
		}
		else
		{
			_Button.Image = _CollapsedIcon;
		}
		
	}
	
	private void Extender_Click(object sender, System.EventArgs e)
	{
		isExpanded = !isExpanded;
	}
	
	protected override System.Windows.Forms.Button GetExtenderControl()
	{
		if (_Button != null)
		{
			return _Button;
		}
		else
		{
			_Button = new System.Windows.Forms.Button() { Name = "ExtenderButton" };
			_Button.Click += Extender_Click;
		
			return _Button;
		}
		
	}
	
	protected override void OnExpanded(System.EventArgs e)
	{
		base.OnExpanded(e);
		ApplyIcon();
	}
	
	protected override void OnCollabsed(System.EventArgs e)
	{
		base.OnCollabsed(e);
		ApplyIcon();
	}
}
}
