/*
 * Panel that binds a single Selection value to its child RadioButtons through their Tag. Each
 * RadioButton added to it is subscribed to CheckedChanged, and checking one stores its Tag as
 * Selection. Assigning Selection, whether from a button or from code, re-checks the buttons whose
 * Tag matches and raises SelectionChanged, then SelectionIntegerChanged. SelectionInteger is the
 * same value read through a Visual Basic integer conversion.
 */
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.Forms
{

public class RadioPanel : System.Windows.Forms.Panel
{
	[System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
	private System.EventHandler SelectionChangedEvent;
	
	
	public event System.EventHandler SelectionChanged
	{
		add
		{
			// Lock-free subscribe: the combined delegate is built from the value just read and
			// stored only if the field still holds that value, retrying otherwise so concurrent
			// add and remove calls don't lose each other's changes.
			var handler = SelectionChangedEvent;
			System.EventHandler eventDelegate;
			do
			{
				eventDelegate = handler;
				var newDelegate = (System.EventHandler)System.Delegate.Combine(eventDelegate, value);
				handler = System.Threading.Interlocked.CompareExchange(ref SelectionChangedEvent, newDelegate, eventDelegate);
			} while (handler != eventDelegate);
		}
		remove
		{
			var handler = SelectionChangedEvent;
			System.EventHandler eventDelegate;
			do
			{
				eventDelegate = handler;
				var newDelegate = (System.EventHandler)System.Delegate.Remove(eventDelegate, value);
				handler = System.Threading.Interlocked.CompareExchange(ref SelectionChangedEvent, newDelegate, eventDelegate);
			} while (handler != eventDelegate);
		}
	}
	
	[System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
	private System.EventHandler SelectionIntegerChangedEvent;
	
	
	public event System.EventHandler SelectionIntegerChanged
	{
		add
		{
			var handler = SelectionIntegerChangedEvent;
			System.EventHandler eventDelegate;
			do
			{
				eventDelegate = handler;
				var newDelegate = (System.EventHandler)System.Delegate.Combine(eventDelegate, value);
				handler = System.Threading.Interlocked.CompareExchange(ref SelectionIntegerChangedEvent, newDelegate, eventDelegate);
			} while (handler != eventDelegate);
		}
		remove
		{
			var handler = SelectionIntegerChangedEvent;
			System.EventHandler eventDelegate;
			do
			{
				eventDelegate = handler;
				var newDelegate = (System.EventHandler)System.Delegate.Remove(eventDelegate, value);
				handler = System.Threading.Interlocked.CompareExchange(ref SelectionIntegerChangedEvent, newDelegate, eventDelegate);
			} while (handler != eventDelegate);
		}
	}
	
	private object _Selection;
	public object Selection
	{
		get
		{
			return _Selection;
		}
		set
		{
			// Both events fire on every assignment, even when the new value equals the old one.
			_Selection = value;
			OnSelectionChanged();
		}
	}
	
	public int SelectionInteger
	{
		get
		{
			return Conversions.ToInteger(Selection);
		}
		set
		{
			Selection = value;
		}
	}
	
	private void OnSelectionChanged()
	{
		// Only direct children are visited; a button with no Tag is always unchecked, so it can
		// never stand for the selection.
		foreach (System.Windows.Forms.Control c in this.Controls)
		{
			System.Windows.Forms.RadioButton rb = c as System.Windows.Forms.RadioButton;
			if (rb == null)
			{
				continue;
			}
			if (rb.Tag == null)
			{
				rb.Checked = false;
			}
			else
			{
				// Uses Visual Basic object equality with binary string comparison rather than
				// Equals. Setting Checked to a new value raises CheckedChanged, which can assign
				// Selection again and re-enter this method before the loop ends.
				rb.Checked = Operators.ConditionalCompareObjectEqual(rb.Tag, Selection, false);
			}
		}
		
		if (SelectionChangedEvent != null)
		{
			SelectionChangedEvent(this, System.EventArgs.Empty);
		}
		if (SelectionIntegerChangedEvent != null)
		{
			SelectionIntegerChangedEvent(this, System.EventArgs.Empty);
		}
	}
	
	protected override void OnControlAdded(System.Windows.Forms.ControlEventArgs e)
	{
		if (e.Control is System.Windows.Forms.RadioButton)
		{
			// Subscribing before base.OnControlAdded means the button is already wired when
			// ControlAdded handlers run.
			Attach(e.Control);
		}
		base.OnControlAdded(e);
	}
	
	protected override void OnControlRemoved(System.Windows.Forms.ControlEventArgs e)
	{
		if (e.Control is System.Windows.Forms.RadioButton)
		{
			Dettach(e.Control);
		}
		base.OnControlRemoved(e);
	}
	
	private void Attach(System.Windows.Forms.Control c)
	{
		System.Windows.Forms.RadioButton rb = c as System.Windows.Forms.RadioButton;
		if (rb == null)
		{
			return;
		}
		rb.CheckedChanged += CheckedChanged;
	}
	
	private void Dettach(System.Windows.Forms.Control c)
	{
		System.Windows.Forms.RadioButton rb = c as System.Windows.Forms.RadioButton;
		if (rb == null)
		{
			return;
		}
		rb.CheckedChanged -= CheckedChanged;
	}
	
	private void CheckedChanged(object sender, System.EventArgs e)
	{
		System.Windows.Forms.RadioButton rb = sender as System.Windows.Forms.RadioButton;
		if (rb == null)
		{
			return;
		}
		// Unchecking is ignored, so only the newly checked button in a switch writes Selection.
		if (rb.Checked)
		{
			Selection = rb.Tag;
		}
	}
}
}
