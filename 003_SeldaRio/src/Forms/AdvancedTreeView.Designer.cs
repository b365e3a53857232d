namespace SeldaRio.Forms
{

public class AdvancedTreeView : System.Windows.Forms.TreeView
{
	
	private bool _MouseMoveEventDispatching;
	
	private AdvancedTreeNode _MouseOverTreeNode;
	
	public AdvancedTreeView() : base()
	{
		_MouseMoveEventDispatching = false;
		_MouseOverTreeNode = null;
	}
	
	public bool MouseMoveEventDispatching
	{
		get
		{
			return _MouseMoveEventDispatching;
		}
		set
		{
			_MouseMoveEventDispatching = value;
			if (!_MouseMoveEventDispatching)
			{
				_MouseOverTreeNode = null;
			}
		}
	}
	
	protected override void OnAfterCheck(System.Windows.Forms.TreeViewEventArgs e)
	{
		base.OnAfterCheck(e);
		if (e.Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)e.Node).OnAfterCheck(e);
		}
	}
	
	protected override void OnAfterCollapse(System.Windows.Forms.TreeViewEventArgs e)
	{
		base.OnAfterCollapse(e);
		if (e.Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)e.Node).OnAfterCollapse(e);
		}
	}
	
	protected override void OnAfterExpand(System.Windows.Forms.TreeViewEventArgs e)
	{
		base.OnAfterExpand(e);
		if (e.Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)e.Node).OnAfterExpand(e);
		}
	}
	
	protected override void OnAfterLabelEdit(System.Windows.Forms.NodeLabelEditEventArgs e)
	{
		base.OnAfterLabelEdit(e);
		if (e.Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)e.Node).OnAfterLabelEdit(e);
		}
	}
	
	protected override void OnAfterSelect(System.Windows.Forms.TreeViewEventArgs e)
	{
		base.OnAfterSelect(e);
		if (e.Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)e.Node).OnAfterSelect(e);
		}
	}
	
	protected override void OnBeforeCheck(System.Windows.Forms.TreeViewCancelEventArgs e)
	{
		base.OnBeforeCheck(e);
		if (e.Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)e.Node).OnBeforeCheck(e);
		}
	}
	
	protected override void OnBeforeCollapse(System.Windows.Forms.TreeViewCancelEventArgs e)
	{
		base.OnBeforeCollapse(e);
		if (e.Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)e.Node).OnBeforeCollapse(e);
		}
	}
	
	protected override void OnBeforeExpand(System.Windows.Forms.TreeViewCancelEventArgs e)
	{
		base.OnBeforeExpand(e);
		if (e.Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)e.Node).OnBeforeExpand(e);
		}
	}
	
	protected override void OnBeforeLabelEdit(System.Windows.Forms.NodeLabelEditEventArgs e)
	{
		base.OnBeforeLabelEdit(e);
		if (e.Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)e.Node).OnBeforeLabelEdit(e);
		}
	}
	
	protected override void OnBeforeSelect(System.Windows.Forms.TreeViewCancelEventArgs e)
	{
		base.OnBeforeSelect(e);
		if (e.Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)e.Node).OnBeforeSelect(e);
		}
	}
	
	protected override void OnDrawNode(System.Windows.Forms.DrawTreeNodeEventArgs e)
	{
		base.OnDrawNode(e);
		if (e.Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)e.Node).OnDrawNode(e);
		}
	}
	
	protected override void OnItemDrag(System.Windows.Forms.ItemDragEventArgs e)
	{
		base.OnItemDrag(e);
		if (SelectedNode is AdvancedTreeNode)
		{
			((AdvancedTreeNode)SelectedNode).OnItemDrag(e);
		}
	}
	
	protected override void OnClick(System.EventArgs e)
	{
		base.OnClick(e);
		if (SelectedNode is AdvancedTreeNode)
		{
			((AdvancedTreeNode)SelectedNode).OnClick(e);
		}
	}
	
	protected override void OnDoubleClick(System.EventArgs e)
	{
		base.OnDoubleClick(e);
		if (SelectedNode is AdvancedTreeNode)
		{
			((AdvancedTreeNode)SelectedNode).OnDoubleClick(e);
		}
	}
	
	protected override void OnMouseClick(System.Windows.Forms.MouseEventArgs e)
	{
		base.OnMouseClick(e);
		if (HitTest(e.Location).Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)HitTest(e.Location).Node).OnMouseClick(e);
		}
	}
	
	protected override void OnMouseDoubleClick(System.Windows.Forms.MouseEventArgs e)
	{
		base.OnMouseDoubleClick(e);
		if (HitTest(e.Location).Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)HitTest(e.Location).Node).OnMouseDoubleClick(e);
		}
	}
	
	protected override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
	{
		base.OnMouseDown(e);
		if (HitTest(e.Location).Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)HitTest(e.Location).Node).OnMouseDown(e);
		}
	}
	
	protected override void OnMouseUp(System.Windows.Forms.MouseEventArgs e)
	{
		base.OnMouseUp(e);
		if (HitTest(e.Location).Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)HitTest(e.Location).Node).OnMouseUp(e);
		}
	}
	
	protected override void OnMouseHover(System.EventArgs e)
	{
		base.OnMouseHover(e);
		System.Windows.Forms.TreeViewHitTestInfo thit = HitTest(PointToClient(System.Windows.Forms.Control.MousePosition));
		if (thit.Node is AdvancedTreeNode)
		{
			((AdvancedTreeNode)thit.Node).OnMouseHover(e);
		}
	}
	
	protected override void OnMouseLeave(System.EventArgs e)
	{
		base.OnMouseLeave(e);
		if (_MouseMoveEventDispatching)
		{
			if (_MouseOverTreeNode != null)
			{
				_MouseOverTreeNode.OnMouseLeave(new System.EventArgs());
			}
			_MouseOverTreeNode = null;
		}
	}
	protected override void OnMouseMove(System.Windows.Forms.MouseEventArgs e)
	{
		base.OnMouseMove(e);
		if (_MouseMoveEventDispatching)
		{
			System.Windows.Forms.TreeViewHitTestInfo thit = HitTest(e.Location);
		
			if (thit.Node != null)
			{
				MouseMoveTreeNode(thit.Node as AdvancedTreeNode, e);
			}
		}
	}
	
	private void MouseMoveTreeNode(AdvancedTreeNode TreeNode, System.Windows.Forms.MouseEventArgs e)
	{
		if (_MouseMoveEventDispatching)
		{
			if (_MouseOverTreeNode == null & TreeNode != null)
			{
				TreeNode.OnMouseEnter(new System.EventArgs());
				_MouseOverTreeNode = TreeNode;
				_MouseOverTreeNode.OnMouseMove(e);
			}
			else if (_MouseOverTreeNode != null & TreeNode == null)
			{
				_MouseOverTreeNode.OnMouseLeave(new System.EventArgs());
				_MouseOverTreeNode = null;
			}
			else if (_MouseOverTreeNode != null & TreeNode != null)
			{
				if (_MouseOverTreeNode.Equals(TreeNode))
				{
					_MouseOverTreeNode.OnMouseMove(e);
				}
				else
				{
					_MouseOverTreeNode.OnMouseLeave(new System.EventArgs());
					_MouseOverTreeNode = TreeNode;
					_MouseOverTreeNode.OnMouseEnter(new System.EventArgs());
					_MouseOverTreeNode.OnMouseMove(e);
				}
			}
		}
	}
	
	protected override void OnKeyDown(System.Windows.Forms.KeyEventArgs e)
	{
		base.OnKeyDown(e);
		if (SelectedNode is AdvancedTreeNode)
		{
			((AdvancedTreeNode)SelectedNode).OnKeyDown(e);
		}
	}
	
	protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
	{
		base.OnKeyPress(e);
		if (SelectedNode is AdvancedTreeNode)
		{
			((AdvancedTreeNode)SelectedNode).OnKeyPress(e);
		}
	}
	
	protected override void OnKeyUp(System.Windows.Forms.KeyEventArgs e)
	{
		base.OnKeyUp(e);
		if (SelectedNode is AdvancedTreeNode)
		{
			((AdvancedTreeNode)SelectedNode).OnKeyUp(e);
		}
	}
}
}
